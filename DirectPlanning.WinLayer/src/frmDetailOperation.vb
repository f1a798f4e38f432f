' Detail form that creates, duplicates, views or edits one activity record, titled "Activité" in
' service mode and "Opération" otherwise, and backed by the claAppGestionActivite held in
' _oClassGestion. Formulaire_Configurer sets up layout and labels, then initialises, duplicates or
' loads the record according to the mode. It then decides whether the unit of work may change and
' stores the reason in _shtCodeErreurUnite, which the unit button's handler reads later. Values
' move from the controls into ClasseGestion.Enregistrement in f_Positionne_Donnees_Enregistrement
' and back in f_Positionne_Donnees_Formulaire. While _blnActionEnCours is set,
' Action_Valider_Unite_Oeuvre returns False without doing anything. After a successful save, a
' supplied Ressource is linked to the saved activity.
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports VSOrdo30.claCtlGestionGanttPlanning
Imports CalreVo.Controls
Imports System.Windows.Forms

Public Class frmDetailOperation
    Inherits frmAdvDetailRoot

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub

    ''' <summary>
    ''' Builds the form for a given planning and parent list; the title and the code column name are
    ''' chosen here, before any mode is known.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_frmListeParent As frmAdvListeRoot, ByVal p_oPalette As claPalette)

        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        ' With no palette a default claPaletteDP is created; a palette of another type makes the
        ' CType fail with an InvalidCastException.
        If p_oPalette Is Nothing Then
            _oPalette = New claPaletteDP()
        Else
            _oPalette = CType(p_oPalette, claPaletteDP)
        End If

        InitializeComponent()

        If p_oPlanning.Mode_Service Then
            Me._strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1761", "Activité")
        Else
            Me._strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération")
        End If
        Me._strNomChampCode = _oPlanning.dsActivite.ACTIVITE.COD_ACTIVITEColumn.ColumnName

        Me._oClassGestion = New claAppGestionActivite(_oBag, _oPlanning)

        ' Creation de la 'Table' Unite d'oeuvre
        Me._dt_UniteOeuvre = New dsUniteOeuvre0.UNITE_OEUVREDataTable()

        ' _dt_UniteOeuvre was just created and holds no rows, so this merge brings no data into
        ' dsActivite.UNITE_OEUVRE.
        _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_dt_UniteOeuvre, True)

        ' Starts with no linked resource and a non-null current unit code, because
        ' f_Positionne_Donnees_Formulaire calls Trim on _strCodeCourant.
        Me._oClaRessource = Nothing
        _strCodeCourant = String.Empty
    End Sub
#Region "Declaration des variables"

    Private _oPalette As claPaletteDP = New claPaletteDP()
    ''' <summary>
    ''' White acts as the "no initial colour yet" marker for the second colour button: while it is
    ''' White, that button draws a new colour instead of restoring one.
    ''' </summary>
    Private _Couleur_Initiale As System.Drawing.Color = Drawing.Color.White

    ' Table 'Unite Oeuvre'
    Private _dt_UniteOeuvre As dsUniteOeuvre0.UNITE_OEUVREDataTable
    ''' <summary>
    ''' When not Nothing, this code is forced into the unit field and the field is locked.
    ''' </summary>
    Private _strUniteOeuvre As String
    Private _oClaRessource As claAppGestionRessource
    Private _ToolTip As New ToolTip()
    Private _ToolTipCoul As New ToolTip()

#End Region

#Region "Proprietes"

    ''' <summary>
    ''' Setting this before Formulaire_Configurer fixes the unit of work; the field becomes
    ''' read-only and its picker button disabled.
    ''' </summary>
    Public Property Unite_Oeuvre() As String
        Get
            Return _strUniteOeuvre
        End Get
        Set(ByVal value As String)
            _strUniteOeuvre = value
        End Set
    End Property

    ''' <summary>
    ''' When set, Formulaire_Saisie_Enregistrer also records an activity/resource association after
    ''' a successful save.
    ''' </summary>
    Public Property Ressource() As claAppGestionRessource
        Get
            Return _oClaRessource
        End Get
        Set(ByVal value As claAppGestionRessource)
            _oClaRessource = value
        End Set
    End Property

    Public ReadOnly Property ClasseGestion() As claAppGestionActivite
        Get
            Return CType(_oClassGestion, claAppGestionActivite)
        End Get
    End Property

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Labels depend on Mode_Service, so the same form reads as an activity or as an operation.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        txt_Couleur.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0677", "Couleur")

        If _oPlanning.Mode_Service Then
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1761", "Activité")
            txt_Cod.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1762", "Code de l'activité")
            txt_Lib.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1763", "Libellé de l'activité")
        Else
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération")
            txt_Cod.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1764", "Code de l'opération")
            txt_Lib.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1765", "Libellé de l'opération")
        End If

        txt_Cod_Unite.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1382", "Unité d'œuvre")

        'ToolTip pour la couleur
        _ToolTipCoul.SetToolTip(Me.txt_Couleur, _oBag.Local.GetText(My.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible"))
        ' The colour hint is given both to a standard ToolTip and to the control's own
        ' ToolTipTexte.
        Me.txt_Couleur.ToolTipTexte = _oBag.Local.GetText(My.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible")

    End Sub

    ''' <summary>
    ''' Order matters: the base call runs first, then layout and labels, then the mode-specific
    ''' load, and the unit lock is decided last, once the record and its unit are in place.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_Code As Object = Nothing) As Boolean

        MyBase.Formulaire_Configurer(p_Mode)

        If Not p_Code Is Nothing Then
        End If

        ' Formulaire_Agencer reads _ModeSaisie, so it must run after the base configuration.
        Formulaire_Agencer()
        Formulaire_Localiser()

        If p_Mode = eModeSaisie.Creation Then
            Formulaire_Saisie_Initialiser()
        ElseIf p_Mode = eModeSaisie.Duplication Then
            Formulaire_Saisie_Dupliquer(CStr(p_Code))
        Else
            Formulaire_Saisie_Charger(p_Code)
        End If

        ' gestion de l'unite d'oeuvre differemment
        ' si aucune machine n'est selectionnee
        '     --> liste des codes, sinon unite d'oeuvre verrouillee

        txt_Cod_Unite.ToolTipTexte = String.Empty
        ' 0 lets the unit button open the picker, 1 means the unit is fixed by the machine, 2
        ' means the activity is linked to compatible machines, and 3 means it is a default
        ' operation; the button handler acts on these values.
        _shtCodeErreurUnite = 0
        If Not Unite_Oeuvre Is Nothing Then
            txt_Cod_Unite.BoxText = Unite_Oeuvre

            ' on sauvegarge comme 1ere validee
            ' validation effectuee en mode muet
            Action_Valider_Unite_Oeuvre(True)

            txt_Cod_Unite.ReadOnly = True
            txt_Lib_Unite.RbtnEnabled = False

            ' associer un texte d'information (cause du non changement
            ' de l'unite d'oeuvre car liee a la machine)
            _ToolTip = New ToolTip()
            txt_Cod_Unite.ToolTipTexte = _oBag.Local.GetText(My.Resources.ID_RES, "_#1766", "L'unité d'œuvre ne peut être différente de celle de la machine sélectionnée.")

            _ToolTip.SetToolTip(Me.txt_Cod_Unite, _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#1766", "L'unité d'œuvre ne peut être différente de celle de la machine sélectionnée."))

            _shtCodeErreurUnite = 1
        Else
            ' Only an existing record can already have machine associations or be a default
            ' operation.
            If Me._ModeSaisie = eModeSaisie.Modification Then
                ' The principal activity is set to the loaded code before the association count is
                ' read on the next line.
                Me.ClasseGestion().ActiviteRessource.ActivitePrincipale = p_Code

                If Me.ClasseGestion().ActiviteRessource.Enregistrements.Length > 0 Then
                    ' The field is locked but the button stays enabled, so clicking it shows the
                    ' message for code 2 or 3 instead of opening the picker.
                    txt_Cod_Unite.ReadOnly = True
                    txt_Lib_Unite.RbtnEnabled = True

                    _shtCodeErreurUnite = 2
                ElseIf Me.ClasseGestion().Est_Operation_Defaut() Then
                    txt_Cod_Unite.ReadOnly = True
                    txt_Lib_Unite.RbtnEnabled = True

                    _shtCodeErreurUnite = 3
                End If
            End If

        End If
        ' Set last: both pickers exit while this is False, so events raised during loading open no
        ' dialog.
        _FormulaireCharge = True
        txt_Cod.Focus()

        Return True

    End Function

    Protected Overrides Sub Formulaire_Agencer()
        txt_Cod.MaxLength = 50
        txt_Lib.MaxLength = 200

        ' The code can only be typed in creation or duplication;
        ' f_Positionne_Donnees_Enregistrement writes COD_ACTIVITE back only in those modes too.
        txt_Cod.ReadOnly = (_ModeSaisie <> eModeSaisie.Creation AndAlso _ModeSaisie <> eModeSaisie.Duplication)

        ' View mode also disables both colour buttons and the unit picker.
        If _ModeSaisie = eModeSaisie.Visualisation Then
            txt_Lib.ReadOnly = True
            txt_Couleur.RbtnEnabled = False
            txt_Couleur.Rbtn2Enabled = False
            txt_Cod_Unite.ReadOnly = True
            txt_Lib_Unite.RbtnEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' A new record's colour becomes the reference; if COULEUR equals White's ARGB value (-1), the
    ''' second colour button will draw the next colour.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        MyBase.Formulaire_Saisie_Initialiser()
        _Couleur_Initiale = Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)
    End Sub

    Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
        MyBase.Formulaire_Saisie_Charger(p_Code)
        ' For a loaded record the reference is reset to White, so the first click on the second
        ' colour button proposes the next colour rather than restoring the stored one.
        _Couleur_Initiale = Drawing.Color.White
    End Sub

    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean

        ' The flag is held only while the two text fields validate, then released before the
        ' record is filled.
        _blnActionEnCours = True

        txt_Cod.Validate()
        txt_Lib.Validate()

        _blnActionEnCours = False

        f_Positionne_Donnees_Enregistrement()

        _blnActionEnCours = True
        ' Messages from the management class are muted during Valider; the text goes back to the
        ' caller through p_strMessage instead.
        _oClassGestion.Active_Evenement_Message = False

        Dim Tabobjet As Integer

        ' Tabobjet reports the field at fault: 1 moves focus to the code, 2 to the label; other
        ' values move nothing.
        If Not _oClassGestion.Valider(Tabobjet) Then
            Select Case Tabobjet
                Case 1
                    txt_Cod.Focus()
                Case 2
                    txt_Lib.Focus()
                Case Else
                    'Pas de traitement spécifique
            End Select
            p_strMessage = _oClassGestion.Dernier_Message
            ' Messages and the flag are restored on the failure path as well, so the next
            ' validation starts from a clean state.
            _oClassGestion.Active_Evenement_Message = True
            _blnActionEnCours = False
            Return False
        End If

        _oClassGestion.Active_Evenement_Message = True
        _blnActionEnCours = False

        Return True

    End Function

    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As MsgBoxResult

        Dim mbr As MsgBoxResult = MyBase.Formulaire_Saisie_Enregistrer(p_Confirmer)

        ' Any base result other than Ok is returned as is, and no resource link is attempted.
        If mbr <> MsgBoxResult.Ok Then
            Return mbr
        End If

        If Not _oClaRessource Is Nothing Then
            ClasseGestion.Charger_RessourceFamille(False)

            ' A value of -1 means no family was found, and then no association is added.
            Dim intIdentifiantFamille As Integer = ClasseGestion.ActiviteFamille.getIdentifiantFamille(1)

            If intIdentifiantFamille <> -1 Then
                ' The association is validated and saved only when Ajouter returns True; the form
                ' still returns Ok if it is not added.
                If ClasseGestion.ActiviteRessource.Ajouter(ClasseGestion.Enregistrement.COD_ACTIVITE, _oClaRessource.Enregistrement.COD_RESSOURCE, intIdentifiantFamille) Then
                    ClasseGestion.ActiviteRessource.Valider()
                    ClasseGestion.ActiviteRessource.Enregistrer()
                End If
            End If
        End If

        Return MsgBoxResult.Ok

    End Function

    Private Sub Formulaire_Charger_ComboBox()

        ' Creation de la 'Table' Unite d'oeuvre
        Dim nr As dsUniteOeuvre0.UNITE_OEUVRERow = _dt_UniteOeuvre.InitNewRow(0)
        nr.LIB_UNITE_OEUVRE = _oLocal.GetText(My.Resources.ID_RES, "_#1769", "<Non renseigné>")
        _dt_UniteOeuvre.AddUNITE_OEUVRERow(nr)

        Dim oDR As DataRow()
        oDR = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Select("", _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn.ColumnName)

        For Idx As Integer = 0 To oDR.Length - 1
            nr = CType(oDR(Idx), dsUniteOeuvre0.UNITE_OEUVRERow)
            _dt_UniteOeuvre.ImportRow(nr)
        Next

    End Sub

    ''' <summary>
    ''' Returns True at the first control that differs from the record, for example a colour changed
    ''' from -1 to another ARGB value; if all match, the management class's own EstModifie decides.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean
        _blnActionEnCours = True

        txt_Cod.Validate()
        txt_Lib.Validate()
        txt_Cod_Unite.Validate()

        _blnActionEnCours = False

        If ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then Return True
        If ClasseGestion.Enregistrement.COD_UNITE_OEUVRE <> txt_Cod_Unite.BoxText Then Return True
        If ClasseGestion.Enregistrement.LIB_ACTIVITE <> txt_Lib.BoxText Then Return True
        If ClasseGestion.Enregistrement.COD_ACTIVITE <> txt_Cod.BoxText Then Return True

        Return _oClassGestion.EstModifie

    End Function

    ''' <summary>
    ''' Copies the controls into the record while holding the flag, so unit validation does not
    ''' react to the Validate calls.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        _blnActionEnCours = True

        txt_Cod.Validate()
        txt_Lib.Validate()
        txt_Cod_Unite.Validate()

        If _ModeSaisie = eModeSaisie.Creation Or _ModeSaisie = eModeSaisie.Duplication Then
            ClasseGestion.Enregistrement.COD_ACTIVITE = txt_Cod.BoxText
        End If
        ClasseGestion.Enregistrement.COULEUR = txt_Couleur.BoxRoBackColor.ToArgb()
        ClasseGestion.Enregistrement.LIB_ACTIVITE = txt_Lib.BoxText
        ClasseGestion.Enregistrement.COD_UNITE_OEUVRE = txt_Cod_Unite.BoxText
        ' Remembers the unit code so f_Positionne_Donnees_Formulaire can put it back after the
        ' record is reloaded.
        _strCodeCourant = txt_Cod_Unite.BoxText

        _blnActionEnCours = False
    End Sub

    ''' <summary>
    ''' Fills the controls from the record's columns, then lets the unit rules below override the
    ''' stored unit code.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()

        txt_Couleur.BoxRoBackColor = Drawing.Color.FromArgb(CInt(_oClassGestion.Enregistrement.Item("COULEUR")))
        txt_Cod.BoxText = CStr(_oClassGestion.Enregistrement.Item("COD_ACTIVITE"))
        txt_Lib.BoxText = CStr(_oClassGestion.Enregistrement.Item("LIB_ACTIVITE"))
        txt_Cod_Unite.BoxText = CStr(_oClassGestion.Enregistrement.Item("COD_UNITE_OEUVRE"))

        ' Gestion differente si mode 'unite d'oeuvre' specifique
        If Not Unite_Oeuvre Is Nothing Then
            txt_Cod_Unite.BoxText = Unite_Oeuvre

            If Action_Valider_Unite_Oeuvre(True) Then
                txt_Cod_Unite.ReadOnly = True
                txt_Lib_Unite.RbtnEnabled = False
            End If
        Else
            ' recuperer la valeur courante
            If _strCodeCourant.Trim().Length > 0 Then
                Me.txt_Cod_Unite.BoxText = _strCodeCourant
                Action_Valider_Unite_Oeuvre(True)
            End If
        End If

        ' The final silent validation refreshes the unit label and left button from whatever code
        ' is now in the field, and clears an unknown code.
        Action_Valider_Unite_Oeuvre(True)

    End Sub

    ' Picker Couleur
    Private Sub Action_Ouvrir_ColorPicker()
        ' Modal colour picker seeded with the palette and current colour; the choice is applied
        ' only on OK, and the dialog is disposed either way.
        Dim frmC As New CalreVo.Kernel.frmColorPicker()

        With frmC
            .StartPosition = FormStartPosition.CenterScreen
            .ShowInTaskbar = False
            .Formulaire_Configurer(_oPalette, Me.txt_Couleur.BoxRoBackColor)

            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.txt_Couleur.BoxRoBackColor = .CouleurChoisie
            End If

            .Dispose()
        End With
    End Sub

    ' picker unite d'oeuvre
    Private Sub Action_Ouvrir_Picker_Unite_Oeuvre()
        Dim frm01 As New frmPickerCodeLib(_oBag)

        ' Does nothing until Formulaire_Configurer has finished.
        If Not _FormulaireCharge Then Exit Sub
        Dim rctScreen As System.Drawing.Rectangle

        Dim objFrm As frmPickerCodeLib = frm01
        With objFrm
            .ds_ListeCodes = _oPlanning.dsUniteOeuvre
            .Nom_DataTable = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.TableName()
            .Nom_Colonne_Code = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.COD_UNITE_OEUVREColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn.ColumnName
            .Largeur_Colonne_Code = Me.txt_Cod_Unite.Width
            .FiltreGrille = ""
            .Titre = _oBag.Local.Gettext(My.Resources.ID_RES, "_#1770", "Sélection d'une unité d'œuvre")
            .Options_Visible = False
            .SelectionMultiplePermise = False
            ' Codes are listed in ORDRE order, one at a time.
            .Tri = "ORDRE"
            rctScreen = Me.txt_Lib_Unite.RectangleToScreen(Me.txt_Lib_Unite.ClientRectangle)
            ' Places the picker at the right end of the unit label field, for example a field at
            ' screen X 400 and 200 wide gives X 584, near its button.
            rctScreen.X += Me.txt_Lib_Unite.Width - 16

            frm01.Location = rctScreen.Location()
            frm01.Code_Initial = Me.txt_Cod_Unite.BoxText
            .Formulaire_Configurer()

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Single selection is set above, so only index 0 is read.
                Me.txt_Cod_Unite.BoxText = frm01._Code_Choisi(0)
                Me.txt_Lib_Unite.BoxText = frm01._Libelle_Choisi(0)
                Me.txt_Cod_Unite.LbtnEnabled = True
                Me.Select(True, True)
                'Le focus n'était plus sur la Fiche Technique! 
            Else
                ' On cancel, focus goes back to the unit code for another entry.
                Me.txt_Cod_Unite.Focus()
            End If

            .Dispose()
        End With
        objFrm = Nothing

    End Sub

    ''' <summary>
    ''' Checks the typed unit code against dsUniteOeuvre and sets the label, left button and
    ''' background; returns True for an empty or known code and False for an unknown one or when the
    ''' flag is already set.
    ''' </summary>
    Private Function Action_Valider_Unite_Oeuvre(ByVal p_Muet As Boolean) As Boolean

        If _blnActionEnCours Then Return False

        _blnActionEnCours = True

        ' An empty code is valid: the label is cleared and the detail button disabled.
        If Me.txt_Cod_Unite.BoxText.Trim().Length = 0 Then
            txt_Lib_Unite.BoxText = ""
            Me.txt_Cod_Unite.LbtnEnabled = False
            Me.txt_Cod_Unite.BoxBackColor = Drawing.Color.White
            Action_Valider_Unite_Oeuvre = True
        Else
            Dim oligne As dsUniteOeuvre0.UNITE_OEUVRERow
            oligne = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(Me.txt_Cod_Unite.BoxText)

            If oligne Is Nothing Then
                ' Silent mode simply clears an unknown code, without a message or focus change.
                If p_Muet And Me.txt_Cod_Unite.BoxText.Trim().Length > 0 Then
                    Me.txt_Cod_Unite.BoxText = ""
                    txt_Lib_Unite.BoxText = ""
                    Me.txt_Cod_Unite.LbtnEnabled = False
                    Me.txt_Cod_Unite.BoxBackColor = Drawing.Color.White
                Else
                    ' The error shows once: after the first failure the field is Salmon, so
                    ' repeated failures stay quiet until an empty or known code resets it to
                    ' White.
                    If Not txt_Cod_Unite.BoxBackColor = Drawing.Color.Salmon Then
                        Dim strMessage As String = _oLocal.GetText(My.Resources.ID_RES, "_#1771", "L'unité d'œuvre '%1' n'existe pas.", Me.txt_Cod_Unite.BoxText)
                        MessageBox.Show(Me, strMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    Me.txt_Cod_Unite.Focus()
                    txt_Lib_Unite.BoxText = ""
                    Me.txt_Cod_Unite.LbtnEnabled = False
                    Me.txt_Cod_Unite.BoxBackColor = Drawing.Color.Salmon
                End If
                Action_Valider_Unite_Oeuvre = False
            Else
                Me.txt_Cod_Unite.BoxBackColor = Drawing.Color.White
                txt_Lib_Unite.BoxText = oligne.LIB_UNITE_OEUVRE
                Me.txt_Cod_Unite.LbtnEnabled = True
                Action_Valider_Unite_Oeuvre = True
            End If
        End If

        ' The flag is released on every path, because no branch returns early once it is set.
        _blnActionEnCours = False

        Return Action_Valider_Unite_Oeuvre

    End Function

    ''' <summary>
    ''' Shows the selected unit of work in a read-only detail window, offset 30 pixels from this
    ''' form.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Detail_Unite_Oeuvre()
        Dim frm01 As frmDetailUnite_Oeuvre
        If Not _FormulaireCharge Then Exit Sub
        If Not Me.Action_Valider_Unite_Oeuvre(True) Then Exit Sub

        ' An empty code passes validation with True, so it is checked separately here.
        If Me.txt_Cod_Unite.BoxText.Length = 0 Then Exit Sub

        frm01 = New frmDetailUnite_Oeuvre(_oBag, _oPlanning, Nothing, _oPalette)

        With frm01
            .StartPosition = System.Windows.Forms.FormStartPosition.Manual
            .Left = Me.Left + 30
            .Top = Me.Top + 30
        End With

        frm01.Formulaire_Configurer(eModeSaisie.Visualisation, Me.txt_Cod_Unite.BoxText)
        frm01.ShowDialog(Me)
        frm01.Dispose()

    End Sub

#End Region

#Region "Handles_Controles"

    Private Sub txt_Couleur_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        Action_Ouvrir_ColorPicker()
    End Sub


    ''' <summary>
    ''' The first use with a White reference draws the next colour and keeps it as the reference;
    ''' later clicks only restore that colour if it was changed.
    ''' </summary>
    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click

        If _Couleur_Initiale.ToArgb = Drawing.Color.White.ToArgb Then
            txt_Couleur.BoxRoBackColor = CType(ClasseGestion, claAppGestionRoot).Get_Couleur_Suivante()
            _Couleur_Initiale = txt_Couleur.BoxRoBackColor
        Else
            If txt_Couleur.BoxRoBackColor <> _Couleur_Initiale Then
                txt_Couleur.BoxRoBackColor = _Couleur_Initiale
            End If
        End If
    End Sub

    Dim _shtCodeErreurUnite As Short = 0
    Dim _strCodeCourant As String = String.Empty

    ''' <summary>
    ''' Uses the reason chosen in Formulaire_Configurer: pick freely, stay silent, or explain why
    ''' the unit cannot change.
    ''' </summary>
    Private Sub txt_Lib_Unite_RightButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Lib_Unite.RightButtonClick

        Select Case _shtCodeErreurUnite
            Case 0

                Action_Ouvrir_Picker_Unite_Oeuvre()

            Case 1

                'par de message particulier

            Case 2

                MessageBox.Show(Me, _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#1772", "Cette opération est configurée en association avec au moins une machine compatible.%/%/Veuillez supprimer cette association avant de pouvoir modifier l'unité d'œuvre."), _
                                            Me.Text, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error)
            Case 3

                MessageBox.Show(Me, _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#1773", "Cette opération est utilisée comme opération par défaut sur au moins une machine.%/%/Veuillez supprimer cette association avant de pouvoir modifier l'unité d'œuvre."), _
                                                              Me.Text, _
                                                              MessageBoxButtons.OK, _
                                                              MessageBoxIcon.Error)
        End Select

    End Sub
#End Region

    Private Sub txt_Cod_Unite_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Unite.Validated
        ' Not silent: an unknown code typed by the user shows an error and turns the field Salmon.
        Action_Valider_Unite_Oeuvre(False)
    End Sub

    Private Sub txt_Cod_Unite_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Unite.LeftButtonClick
        ' The left button is enabled only after a known code has been validated.
        Action_Ouvrir_Fenetre_Detail_Unite_Oeuvre()
    End Sub
End Class
