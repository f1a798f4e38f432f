' Edits a single work unit (code, label and colour) in a detail form, with a helper object that
' holds the record, validates it and supplies colours. Formulaire_Configurer lays out the controls
' for the entry mode, localises them, then starts a new entry, a duplicate or loads an existing
' one. Data goes from the record to the boxes in f_Positionne_Donnees_Formulaire and back in
' f_Positionne_Donnees_Enregistrement. _Couleur_Initiale is shared by the entry methods and the
' second colour button, which either takes the next available colour or restores the remembered
' one.
Imports DirectPlanning.WSLayer


Public Class frmDetailUnite_Oeuvre
    Inherits frmAdvDetailRoot

#Region "Attributs et propriétés de classe"
    Private _oPalette As New claPaletteDP
    ''' <summary>
    ''' Colour the second colour button restores; white means there is none yet, so that button
    ''' fetches the next available colour instead.
    ''' </summary>
    Private _Couleur_Initiale As System.Drawing.Color = System.Drawing.Color.White
    Private _FormulaireModifie As Boolean
    Private _ToolTip As New System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Typed view of the helper object that the second constructor creates.
    ''' </summary>
    Protected ReadOnly Property ClasseGestion() As claAppGestionUniteOeuvre
        Get
            Return CType(_oClassGestion, claAppGestionUniteOeuvre)
        End Get
    End Property

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' This constructor leaves the palette from the field initializer and sets up no helper object.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_frmListeParent As frmAdvListeRoot, ByVal p_oPalette As CalreVo.Kernel.claPalette)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
        ' Without a palette, a fresh one is created so the colour picker always has one to show.
        If p_oPalette Is Nothing Then
            _oPalette = New claPaletteDP
        Else
            _oPalette = CType(p_oPalette, claPaletteDP)
        End If
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        _strNomChampCode = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.COD_UNITE_OEUVREColumn.ColumnName
        _strTitreFenetre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1382", "Unité d'œuvre")
        _oClassGestion = New claAppGestionUniteOeuvre(_oBag, _oPlanning)
    End Sub


#End Region

#Region "Fonctions et méthodes privées ou protégées"


    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        txt_Couleur.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0677", "Couleur")
        ' Input limits: 50 characters for the code and 200 for the label.
        txt_Cod.MaxLength = 50
        txt_Lib.MaxLength = 200
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1814", "Détail : Unité d'œuvre")
        txt_Cod.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1815", "Code de l'unité d'œuvre")
        txt_Lib.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1816", "Libellé de l'unité d'œuvre")
        _ToolTip.SetToolTip(Me.txt_Couleur, _oBag.Local.GetText(My.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible"))
        txt_Couleur.ToolTipTexte = _oBag.Local.GetText(My.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible")
    End Sub
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_Code As Object = Nothing) As Boolean
        MyBase.Formulaire_Configurer(p_Mode)

        If p_Code IsNot Nothing Then

        End If
        ' Layout and localisation run before the entry setup, so the controls are read-only as
        ' needed before data is shown.
        Formulaire_Agencer()
        Formulaire_Localiser()
        If p_Mode = eModeSaisie.Creation Then
            Formulaire_Saisie_Initialiser()
        ElseIf p_Mode = eModeSaisie.Duplication Then
            Formulaire_Saisie_Dupliquer(p_Code)
        Else
            Formulaire_Saisie_Charger(p_Code)
        End If

        ' Flag set only after all setup is done.
        _FormulaireCharge = True
        txt_Cod.Focus()

        Return True

    End Function

    Protected Overrides Sub Formulaire_Agencer()

        ' The code is editable only when a new record is created or duplicated; in any other mode
        ' it stays read-only.
        txt_Cod.ReadOnly = Not (_ModeSaisie = eModeSaisie.Creation Or _ModeSaisie = eModeSaisie.Duplication)
        If _ModeSaisie = eModeSaisie.Consultation Then
            txt_Lib.ReadOnly = True
            txt_Couleur.RbtnEnabled = False
            txt_Couleur.Rbtn2Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Traitement à effectuer par l'interface pour initialiser la saisie d'un nouvelle élément.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        MyBase.Formulaire_Saisie_Initialiser()
        ' Remembers the new record's colour so the second button can restore it; if that colour is
        ' white, the button takes the next colour instead.
        _Couleur_Initiale = System.Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)
    End Sub

    Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
        MyBase.Formulaire_Saisie_Charger(p_Code)
        ' With white as the remembered colour, the first click on the second button for a loaded
        ' record fetches the next available colour.
        _Couleur_Initiale = System.Drawing.Color.White
    End Sub

    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        txt_Cod.Validate()
        txt_Lib.Validate()
        ' The boxes are copied into the record first, so validation checks what the user typed.
        Me.f_Positionne_Donnees_Enregistrement()

        Dim IDLot As eLotControle, ChampControle As Control
        ' Messages are turned off during validation and turned back on in both branches; on
        ' failure the text is taken from Dernier_Message.
        _oClassGestion.Active_Evenement_Message = False
        If ClasseGestion.Valider(IDLot) = False Then

            ' IDLot tells which group of checks failed; only the code and label groups have a box
            ' to focus.
            Select Case IDLot
                Case eLotControle.Radical
                    ChampControle = txt_Cod
                Case eLotControle.Lib_Long
                    ChampControle = txt_Lib
            End Select
            If ChampControle IsNot Nothing Then ChampControle.Focus()
            _oClassGestion.Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False
        Else
            _oClassGestion.Active_Evenement_Message = True
            Return True
        End If

    End Function
    Protected Overrides Function f_Controle_Modification() As Boolean
        txt_Cod.Validate()
        txt_Lib.Validate()

        ' Each box is compared to the record; the colour is compared as an ARGB integer, so any
        ' change in the picked colour counts.
        If Not ClasseGestion.Enregistrement.COULEUR = txt_Couleur.BoxRoBackColor.ToArgb Then
            Return True
        ElseIf Not ClasseGestion.Enregistrement.COD_UNITE_OEUVRE = txt_Cod.BoxText Then
            Return True
        ElseIf Not ClasseGestion.Enregistrement.LIB_UNITE_OEUVRE = txt_Lib.BoxText Then
            Return True
        ElseIf _oClassGestion.EstModifie = True Then
            Return True
        Else
            Return False
        End If

    End Function
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        txt_Cod.Validate()
        txt_Lib.Validate()
        With ClasseGestion
            ' The code is written only in the two modes where its box can be edited.
            If _ModeSaisie = eModeSaisie.Creation Or _ModeSaisie = eModeSaisie.Duplication Then

                .Enregistrement.COD_UNITE_OEUVRE = txt_Cod.BoxText
            End If
            .Enregistrement.COULEUR = txt_Couleur.BoxRoBackColor.ToArgb
            .Enregistrement.LIB_UNITE_OEUVRE = txt_Lib.BoxText
        End With

    End Sub
    ''' <summary>
    ''' Fills the boxes from the record; the reverse of f_Positionne_Donnees_Enregistrement.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()

        With ClasseGestion
            txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(.Enregistrement.COULEUR)
            txt_Cod.BoxText = .Enregistrement.COD_UNITE_OEUVRE
            txt_Lib.BoxText = .Enregistrement.LIB_UNITE_OEUVRE
        End With


    End Sub

#Region "Gestion couleur"
    Private Sub Action_Ouvrir_ColorPicker()
        ' The picker opens modal and centred, starting from the palette and the current colour.
        ' The box changes only on OK, and the form is disposed afterwards because closing a dialog
        ' does not free it.
        Dim ColorPickerForm As New CalreVo.Kernel.frmColorPicker

        ColorPickerForm.ShowInTaskbar = False
        ColorPickerForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        ColorPickerForm.Formulaire_Configurer(_oPalette, txt_Couleur.BoxRoBackColor)
        If ColorPickerForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            txt_Couleur.BoxRoBackColor = ColorPickerForm.CouleurChoisie
        End If
        ColorPickerForm.Dispose()

    End Sub
    Private Sub txt_Couleur_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        Action_Ouvrir_ColorPicker()
    End Sub

    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click
        ' ARGB comparison, so any white value matches. Example: after a load, the first click
        ' shows the next colour and remembers it; once the user picks another colour in the
        ' picker, a later click restores the remembered one.
        If _Couleur_Initiale.ToArgb = System.Drawing.Color.White.ToArgb Then
            txt_Couleur.BoxRoBackColor = ClasseGestion.Get_Couleur_Suivante
            _Couleur_Initiale = txt_Couleur.BoxRoBackColor
        ElseIf Not txt_Couleur.BoxRoBackColor = _Couleur_Initiale Then
            txt_Couleur.BoxRoBackColor = _Couleur_Initiale
        End If
    End Sub

#End Region


#End Region
End Class
