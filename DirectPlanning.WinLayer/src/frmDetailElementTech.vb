' Shows one technical element record (code, label, colour) under a parent element-technique
' configuration, for creation, duplication, consultation or editing. The parameterised constructor
' builds two management objects: one for the element rows, and a read-only one for the
' configuration, whose record supplies field labels and the element number passed to every load,
' add and duplicate call. Formulaire_Configurer must be called next: it loads the configuration,
' lays out and localises the controls, then initialises, duplicates or loads the element according
' to the mode. Values move from the management record into the boxes through the Saisie methods
' and f_Positionne_Donnees_Formulaire, and back through f_Positionne_Donnees_Enregistrement or
' ElementTech_Modifier_Row before validation. The colour box has a picker button and a second
' button that applies the colour proposed in _CouleurFlash.
Imports DirectPlanning.AppLayer
Public Class frmDetailElementTech
    Inherits frmAdvDetailRoot

    ''' <summary>
    ''' Palette handed to the colour picker and read for the duplication proposal; replaced in the
    ''' constructor when a palette is supplied.
    ''' </summary>
    Private _oPalette As New claPaletteDP
    ''' <summary>
    ''' Colour proposed by the second colour button; White means no proposal yet and makes the
    ''' button fetch the next free colour.
    ''' </summary>
    Private _CouleurFlash As System.Drawing.Color = Color.White
    Private _FormulaireModifie As Boolean
    Private _AppDonnee As DirectPlanning.AppLayer.claAppDonnee
    ''' <summary>
    ''' Configuration manager whose Enregistrement provides the labels and the NUM_ELEMENT_TECHNIQUE
    ''' used for every row operation.
    ''' </summary>
    Private _oclaConfigtechnique As claAppGestionConfigElementTechnique
    Private _ToolTip As New ToolTip
    ''' <summary>
    ''' Set by ElementTech_Row_Modifie when an existing record differs from the form, and read back
    ''' through ActualiseAffichage.
    ''' </summary>
    Private _blnActualiseAffichage As Integer

    ''' <summary>
    ''' Exposes the base-class management object, created in the parameterised constructor, through
    ''' its element-technique type.
    ''' </summary>
    Public ReadOnly Property ClasseGestion() As claAppGestionElementTechnique
        Get
            Return Me._oClassGestion
        End Get
    End Property
    ''' <summary>
    ''' Converts the stored flag to Boolean, so any non-zero value reads as True.
    ''' </summary>
    Public ReadOnly Property ActualiseAffichage() As Boolean
        Get
            Return Me._blnActualiseAffichage
        End Get
    End Property


    ''' <summary>
    ''' Designer constructor; it creates neither management object, so only the parameterised
    ''' constructor prepares the form for Formulaire_Configurer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Cet appel est requis par le Concepteur.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Without a palette a new default one is used. The title and code field name are set before
    ''' InitializeComponent, and the management objects are created after it.
    ''' </summary>
    Sub New(ByVal p_oBag As claBag, _
            ByVal p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning, _
            ByVal p_frmListeParent As frmAdvListeRoot, _
            ByVal p_oPalette As CalreVo.Kernel.claPalette)

        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        If p_oPalette Is Nothing Then
            Me._oPalette = New claPaletteDP

        Else
            Me._oPalette = p_oPalette

        End If
        Me._strTitreFenetre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1430", "Elément technique")

        Me._strNomChampCode = "COD_ELEMENT_TECHNIQUE"
        'Cet appel est requis par le Concepteur.
        InitializeComponent()

        ' Initialisation de la classe de traitement
        Me._oClassGestion = New claAppGestionElementTechnique(Me._oBag, Me._oPlanning)
        Me._oclaConfigtechnique = New claAppGestionConfigElementTechnique(Me._oBag, Me._oPlanning)
        ' Opened read-only: this form only reads labels and the element number from the
        ' configuration.
        Me._oclaConfigtechnique.Lecture_Seule = True
    End Sub

    ''' <summary>
    ''' Runs the base localisation first, then sets the colour label, the 50 and 200 character
    ''' limits on code and label, and the same help text on both the tooltip and the control's own
    ''' tooltip property.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        txt_Couleur.LabelText = Me._oLocal.GetText(My.Resources.ID_RES, "_#0677", "Couleur")

        txt_Cod.MaxLength = 50
        txt_Lib.MaxLength = 200

        ' Evenement
        Me._ToolTip.SetToolTip(txt_Couleur, _oBag.Local.GetText(My.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible"))
        txt_Couleur.ToolTipTexte = _oBag.Local.GetText(My.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible")
    End Sub

    ''' <summary>
    ''' Returns False when the configuration does not load or duplication fails. The configuration
    ''' must load before Formulaire_Agencer, which reads its labels. Creation starts an empty row,
    ''' duplication copies p_CodeElement, and any other mode loads it.
    ''' </summary>
    Shadows Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_NumElement As Integer, ByVal p_CodeElement As String) As Boolean
        MyBase.Formulaire_Configurer(p_Mode, p_CodeElement)

        ' Unloads any previous configuration so a reused form does not keep the last element's
        ' data.
        Me._oclaConfigtechnique.Decharger()
        If Not Me._oclaConfigtechnique.Charger(p_NumElement) Then
            Return False
        End If
        Me.Formulaire_Agencer()
        Me.Formulaire_Localiser()

        If p_Mode = eModeSaisie.INTER_CREE Then
            ' Initialisation de la saisie
            Me.Formulaire_Saisie_Initialiser()

        ElseIf p_Mode = eModeSaisie.INTER_DUPLIC Then
            If Not Me.Formulaire_Saisie_Dupliquer(p_CodeElement) Then
                Return False
            End If
        Else
            Me.Formulaire_Saisie_Charger(p_CodeElement)
        End If

        ' The configuration label replaces the title set in the constructor.
        Me._strTitreFenetre = Me._oclaConfigtechnique.Enregistrement.LABEL_ELEMENT_TECHNIQUE

        Me._FormulaireCharge = True

        ' Le focus est activée sur le champ 'Code'
        If Me.txt_Cod.CanFocus Then
            Me.ActiveControl = Me.txt_Cod
        End If
        Return True
    End Function
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Agencement des items du formulaire selon le mode de saisie
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Agencer()
        ' Labels come from the configuration record, so it must already be loaded. The code is
        ' editable only in creation or duplication; consultation also locks the label and disables
        ' both colour buttons. Nothing is unlocked here, so locked controls stay locked if the
        ' form is laid out again.
        Me.Text = Me._oclaConfigtechnique.Enregistrement.LABEL_ELEMENT_TECHNIQUE
        Me.txt_Cod.LabelText = Me._oclaConfigtechnique.Enregistrement.LABEL_COD_ELEMENT_TECHNIQUE
        Me.txt_Lib.LabelText = Me._oclaConfigtechnique.Enregistrement.LABEL_LIB_ELEMENT_TECHNIQUE
        Me.txt_Cod.ReadOnly = Not (Me._ModeSaisie = eModeSaisie.INTER_CREE _
                                    OrElse Me._ModeSaisie = eModeSaisie.INTER_DUPLIC)

        If Me._ModeSaisie = eModeSaisie.INTER_CONSULT Then

            Me.txt_Lib.ReadOnly = True

            Me.txt_Couleur.RbtnEnabled = False
            Me.txt_Couleur.Rbtn2Enabled = False

        End If
    End Sub

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialisation de la saisie d'un nouvel élément
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Saisie_Initialiser()

        ' Mise à jour de la data table détail
        Me._oClassGestion.Annuler()
        ' Any pending row is cancelled and unloaded before a blank row with an empty code is added
        ' under the configuration's number; if the add fails the form closes.
        Me._oClassGestion.Decharger()

        If Me.ClasseGestion.Ajouter(Me._oclaConfigtechnique.Enregistrement.NUM_ELEMENT_TECHNIQUE, "") Then

            Me._rowDetail = Me._oClassGestion.Enregistrement

        Else
            Me.Close()
            Exit Sub
        End If

        ' Mise à jour des champs du formulaire
        Me.txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(Me.ClasseGestion.Enregistrement.COULEUR)
        Me.txt_Cod.BoxText = ""
        Me.txt_Lib.BoxText = ""

        Me.Formulaire_Agencer()

        ' Resets the proposal so the first click on the second colour button fetches the next free
        ' colour.
        Me._CouleurFlash = System.Drawing.Color.White

        ' Le formulaire n'est pas modifié
        Me._SaisieEnregistree = False

        ' Le focus est activée sur le champ 'Code'
        Me.txt_Cod.Focus()
    End Sub
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Duplication d'un élément et positionnement du focus sur le champ libellé
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Protected Function Formulaire_Saisie_Dupliquer(ByVal p_CodeElement As String) As Boolean

        ' Mise à jour de la data table détail
        If Me.ClasseGestion.Dupliquer(Me._oclaConfigtechnique.Enregistrement.NUM_ELEMENT_TECHNIQUE, p_CodeElement) Then

            ' Mise à jour des champs du formulaire
            Me.Formulaire_Agencer()

            Me.txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(Me.ClasseGestion.Enregistrement.COULEUR)
            Me.txt_Cod.BoxText = Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE
            Me.txt_Lib.BoxText = Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE
            ' The code stays editable so the copy can be given its own code.
            Me.txt_Cod.ReadOnly = False

            ' For a copy, the palette's GetCouleurEloignee colour becomes the proposal rather than
            ' the next free colour.
            Me._CouleurFlash = Me._oPalette.GetCouleurEloignee.Color

            ' On positionne le focus sur la zone libellé
            Me.txt_Lib.Focus()
        Else
            Return False
        End If
        Return True
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Mise à jour du détail
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Protected Sub Formulaire_Saisie_Charger(ByVal p_CodeElement As String)

        ' If the load fails or gives no record the boxes stay unset, yet Formulaire_Configurer
        ' still returns True.
        If Not Me.ClasseGestion.Charger(Me._oclaConfigtechnique.Enregistrement.NUM_ELEMENT_TECHNIQUE, p_CodeElement) Then
            Return
        End If

        If Me.ClasseGestion.Enregistrement Is Nothing Then
            Exit Sub
        End If
        Me.Formulaire_Agencer()

        Me.txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(Me.ClasseGestion.Enregistrement.COULEUR)
        Me.txt_Cod.BoxText = Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE
        Me.txt_Lib.BoxText = Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE
        Me.txt_Cod.ReadOnly = True

        ' For an existing record the next free colour is fetched now and kept as the proposal for
        ' the second colour button.
        Me._CouleurFlash = Me.ClasseGestion.Get_Couleur_Suivante()

        ' On positionne le focus sur la zone libellé
        Me.txt_Lib.Focus()

    End Sub

    ''' <summary>
    ''' Copies the record into the boxes without changing read-only states or focus.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()

        txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(Me.ClasseGestion.Enregistrement.COULEUR)
        txt_Cod.BoxText = Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE
        txt_Lib.BoxText = Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE

    End Sub

    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

        ' Validate commits pending edits before BoxText is read.
        Me.txt_Cod.Validate()
        Me.txt_Lib.Validate()

        ' The code is written back only in creation or duplication, the modes where it is
        ' editable.
        If Me._ModeSaisie = eModeSaisie.INTER_CREE Or Me._ModeSaisie = eModeSaisie.INTER_DUPLIC Then
            Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE = Me.txt_Cod.BoxText
        End If

        Me.ClasseGestion.Enregistrement.COULEUR = Me.txt_Couleur.BoxRoBackColor.ToArgb
        Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE = Me.txt_Lib.BoxText

    End Sub

    ''' <summary>
    ''' Code and label are compared in every mode. A colour change alone counts when editing, but in
    ''' creation or duplication only while both code and label are blank; for example a copy whose
    ''' code and label match the record and whose colour alone differs returns False.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean

        Me.txt_Cod.Validate()
        Me.txt_Lib.Validate()

        If Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE <> Me.txt_Cod.BoxText Then
            Return True

        ElseIf Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE <> Me.txt_Lib.BoxText Then
            Return True

        Else
            If Me._ModeSaisie = eModeSaisie.INTER_CREE Or Me._ModeSaisie = eModeSaisie.INTER_DUPLIC Then

                If Me.txt_Cod.BoxText.Trim.Length = 0 AndAlso Me.txt_Lib.BoxText.Trim.Length = 0 Then
                    If Me.ClasseGestion.Enregistrement.COULEUR <> Me.txt_Couleur.BoxRoBackColor.ToArgb Then
                        Return True
                    End If
                End If
            Else
                If Me.ClasseGestion.Enregistrement.COULEUR <> Me.txt_Couleur.BoxRoBackColor.ToArgb Then
                    Return True
                End If
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the form into the record, then validates with event messages off so the error text
    ''' comes back through p_strMessage. Error type 1 focuses the code, 2 the label, other types
    ''' leave focus unchanged. Messages are switched back on in both branches.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        ' -1 is the starting value before Valider sets the error type.
        Dim lTypeErreur As Integer = -1

        Call Me.ElementTech_Modifier_Row()

        Me.ClasseGestion.Active_Evenement_Message = False

        If Not Me.ClasseGestion.Valider(lTypeErreur) Then

            Select Case lTypeErreur
                Case 1
                    Me.txt_Cod.Focus()
                Case 2
                    Me.txt_Lib.Focus()

            End Select

            Me.ClasseGestion.Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False
        Else
            Me.ClasseGestion.Active_Evenement_Message = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Ajoute une ligne de détail au DataTable
    ''' </summary>
    Private Sub ElementTech_Ajouter_Row()
        ' Adds a row under the configuration's number using the code typed in the box.
        If Not Me.ClasseGestion.Ajouter(Me._oclaConfigtechnique.Enregistrement.NUM_ELEMENT_TECHNIQUE, Me.txt_Cod.BoxText) Then
        End If
    End Sub

    ''' <summary>
    ''' Enregistre les valeurs de la ligne de l'élément technique
    ''' </summary>
    Private Sub ElementTech_Modifier_Row()

        ' Unlike f_Positionne_Donnees_Enregistrement, this writes the code in every mode and also
        ' resets the element number from the configuration.
        Me.txt_Cod.Validate()
        Me.txt_Lib.Validate()

        Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE = Me.txt_Cod.BoxText
        ' The ARGB value goes through its text form and back to Integer, so the stored value
        ' equals ToArgb.
        Me.ClasseGestion.Enregistrement.COULEUR = CType(Me.txt_Couleur.BoxRoBackColor.ToArgb.ToString, Integer)
        Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE = Me.txt_Lib.BoxText
        Me.ClasseGestion.Enregistrement.NUM_ELEMENT_TECHNIQUE = Me._oclaConfigtechnique.Enregistrement.NUM_ELEMENT_TECHNIQUE
    End Sub

    ''' <summary>
    ''' Vérifie que la ligne du dataTable a été modifié
    ''' </summary>
    Private Function ElementTech_Row_Modifie() As Boolean

        ' In creation any non-blank code or label counts as a change and colour is ignored.
        ' Otherwise colour, code and label are compared in that order; the first difference also
        ' sets the refresh flag, which nothing here clears.
        Me.txt_Cod.Validate()
        Me.txt_Lib.Validate()

        If Me._ModeSaisie = eModeSaisie.INTER_CREE Then


            If Me.txt_Cod.BoxText.Trim.Length > 0 Then
                Return True
            End If
            If Me.txt_Lib.BoxText.Trim.Length > 0 Then
                Return True
            End If


        Else
            ' on teste les champs remplis
            If Me.ClasseGestion.Enregistrement.COULEUR <> Me.txt_Couleur.BoxRoBackColor.ToArgb.ToString Then
                Me._blnActualiseAffichage = True
                Return True
            End If


            ' on teste les champs remplis
            If Me.ClasseGestion.Enregistrement.COD_ELEMENT_TECHNIQUE <> Me.txt_Cod.BoxText Then
                Me._blnActualiseAffichage = True
                Return True
            End If

            ' on teste les champs remplis
            If Me.ClasseGestion.Enregistrement.LIB_ELEMENT_TECHNIQUE <> Me.txt_Lib.BoxText Then
                Me._blnActualiseAffichage = True
                Return True
            End If

        End If

        ' Modification d'un enreg 
        ' on renvoi faux si aucun champ n'a été modifié

        Return False
    End Function
#Region "Gestion couleur"
    ''' <summary>
    ''' Opens the picker centred and modal, seeded with the palette and the current colour; only OK
    ''' replaces the box colour, and the dialog is disposed in both cases.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker()

        Dim frmColorPicker As New CalreVo.Kernel.frmColorPicker

        frmColorPicker.StartPosition = FormStartPosition.CenterScreen
        frmColorPicker.ShowInTaskbar = False

        ' Appel du formulaire
        frmColorPicker.Formulaire_Configurer(Me._oPalette, Me.txt_Couleur.BoxRoBackColor)
        If frmColorPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Mettre la couleur choisie dans la textbox de couleur et de simulation
            Me.txt_Couleur.BoxRoBackColor = frmColorPicker.CouleurChoisie
        End If
        frmColorPicker.Dispose()
    End Sub


    ''' <summary>
    ''' Handler for the first colour button, which opens the picker.
    ''' </summary>
    Private Sub txt_Couleur_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        ' Ouvrir ColorPicker
        Me.Action_Ouvrir_ColorPicker()
    End Sub

    ' cliquez sur le bouton de la couleur 
    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click
        ' Stocker la couleur de flash
        ' Mettre la couleur proposée dans la textbox de couleur et de simulation
        If Me._CouleurFlash.ToArgb = Color.White.ToArgb Then
            ' Si on ouvre le formulaire sans choisir une couleur
            Me.txt_Couleur.BoxRoBackColor = Me.ClasseGestion.Get_Couleur_Suivante()
            ' The fetched colour becomes the proposal, so later clicks reapply it instead of
            ' fetching another.
            Me._CouleurFlash = Me.txt_Couleur.BoxRoBackColor
        Else
            ' Si une couleur a été proposée, on l'affecte à la textbox
            If Not Me.txt_Couleur.BoxRoBackColor = Me._CouleurFlash Then
                ' Applies the stored proposal, such as the colour fetched in
                ' Formulaire_Saisie_Charger or the palette colour set on duplication; a box
                ' already showing it is left as is.
                Me.txt_Couleur.BoxRoBackColor = Me._CouleurFlash
            End If
        End If
    End Sub
#End Region

End Class
