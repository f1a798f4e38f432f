' Detail form for creating, duplicating, editing or deleting one resource-group record, plus two
' EventArgs classes that carry entity numbers, codes and a row of values. The constructor builds a
' claAppGestionGroupeRessource, which the form reaches through ClasseGestion.
' Formulaire_Configurer sets the layout and the labels, then initialises, duplicates or loads the
' record according to the mode. Record values go into the code, label and colour controls through
' f_Positionne_Donnees_Formulaire, and come back through f_Positionne_Donnees_Enregistrement
' before Valider runs. The colour is stored in the record as an ARGB integer and shown in the
' control as a Color.
#Region " Imports "

Imports System.Windows.Forms


Imports CalreVo
Imports CalreVo.Controls

#End Region

''' <summary>
''' Event data holding the number and code of the modified entity and of its source entity, exactly
''' as passed to the constructor.
''' </summary>
Public Class EventDetailEntite
    Inherits EventArgs
    Public NumEntiteModifiee As Integer
    Public CodeEntiteModifiee As String
    Public NumEntiteSource As Integer
    Public CodeEntiteSource As String

    Public Sub New(ByVal p_NumEntiteModifiee As Integer, ByVal p_CodeEntiteModifiee As String, ByVal p_NumEntiteSource As Integer, ByVal p_CodeEntiteSource As String)
        Me.NumEntiteModifiee = p_NumEntiteModifiee
        Me.CodeEntiteModifiee = p_CodeEntiteModifiee
        Me.NumEntiteSource = p_NumEntiteSource
        Me.CodeEntiteSource = p_CodeEntiteSource
    End Sub
End Class


Public Class EventNouvelleEntite
    Inherits EventArgs
    Public ItemArray() As Object
    Public Code As String
    Public NumEntite As Integer
    ''' <summary>
    ''' The array is cloned, so the event keeps its own array even if the caller later replaces
    ''' elements in theirs; Clone is shallow, so the element objects are still shared, and a Nothing
    ''' array throws here.
    ''' </summary>
    Public Sub New(ByVal p_Code As String, ByVal p_NumEntite As Integer, ByRef p_ItemArray() As Object)
        Me.Code = p_Code
        Me.NumEntite = p_NumEntite
        Me.ItemArray = DirectCast(p_ItemArray.Clone(), Object())
    End Sub
End Class

Public Partial Class frmDetailGroupe_Ressource
    Inherits frmAdvDetailRoot
#Region "Variables de classe"
    ''' <summary>
    ''' Default palette, replaced in the constructor when one is supplied; the colour picker
    ''' receives it.
    ''' </summary>
    Private _oPalette As New claPaletteDP
    ''' <summary>
    ''' White works as the "no reference colour yet" marker for the second colour button.
    ''' </summary>
    Private _Couleur_Initiale As System.Drawing.Color = Color.White
    Private _ToolTip As New ToolTip
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Typed view of the base management object; it is Nothing under the parameterless constructor,
    ''' which never creates one.
    ''' </summary>
    Protected ReadOnly Property ClasseGestion() As claAppGestionGroupeRessource
        Get
            Return DirectCast(Me._oClassGestion, claAppGestionGroupeRessource)
        End Get
    End Property

#End Region

#Region "Constructeurs"
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub

    ''' <summary>
    ''' The base constructor runs first, then the designer controls, then the code field name and
    ''' title; the management object is created last.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_frmListeParent As frmAdvListeRoot, ByVal p_oPalette As CalreVo.Kernel.claPalette)
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
        If p_oPalette Is Nothing Then
            _oPalette = New claPaletteDP
        Else
            ' CType throws if the supplied palette is not a claPaletteDP.
            _oPalette = CType(p_oPalette, claPaletteDP)
        End If
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' The code field name comes from the typed dataset column, so it follows the schema.
        _strNomChampCode = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName
        ' In service mode the title is read from the registry section name; otherwise it is
        ' localised text.
        If _oPlanning.Mode_Service Then
            _strTitreFenetre = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.eChapitreSysRegistre_Planning, SysRegistre.eSousChapitreSysRegistre_General.eSousChapitre_Administration, eCleSysRegistre_Ressource.eCleSysRegistre_Nom_Section_Unique))
        Else
            _strTitreFenetre = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0196", "Section")
        End If
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _oClassGestion = New claAppGestionGroupeRessource(Me._oBag, Me._oPlanning)
    End Sub
#End Region

#Region "Fonctions d'interface"
    ''' <summary>
    ''' In service mode the window title and the code and label captions come from three registry
    ''' keys; the colour caption, the tooltip and the 50 and 200 character limits apply in both
    ''' modes.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        If _oPlanning.Mode_Service = False Then
            Me.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0196", "Section")
            Me.txt_Cod.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0197", "Code section")
            Me.txt_Lib.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0198", "Libellé section")
        Else
            Me.Text = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.eChapitreSysRegistre_Planning, SysRegistre.eSousChapitreSysRegistre_General.eSousChapitre_Administration, eCleSysRegistre_Ressource.eCleSysRegistre_Nom_Section_Unique))
            Me.txt_Cod.LabelText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.eChapitreSysRegistre_Planning, SysRegistre.eSousChapitreSysRegistre_General.eSousChapitre_Administration, eCleSysRegistre_Ressource.eCleSysRegistre_Nom_Court_Section_Unique))
            Me.txt_Lib.LabelText = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.eChapitreSysRegistre_Planning, SysRegistre.eSousChapitreSysRegistre_General.eSousChapitre_Administration, eCleSysRegistre_Ressource.eCleSysRegistre_Nom_Long_Section_Unique))
        End If

        Me.txt_Couleur.LabelText = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0677", "Couleur")

        Me.txt_Cod.MaxLength = 50
        Me.txt_Lib.MaxLength = 200

        ' The same text is set on the shared ToolTip and on the control's own tooltip property.
        _ToolTip.SetToolTip(txt_Couleur, _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible"))
        txt_Couleur.ToolTipTexte = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible")

    End Sub

    ''' <summary>
    ''' Layout runs after the base call, which the mode checks rely on; Creation initialises,
    ''' Duplication passes the code as a string, and every other mode, delete included, loads the
    ''' record. The function always returns True.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_CodeDonnee As Object = Nothing) As Boolean
        MyBase.Formulaire_Configurer(p_Mode, p_CodeDonnee)
        Formulaire_Agencer()
        Formulaire_Localiser()
        If p_Mode = eModeSaisie.eModeSaisie_Creation Then
            Formulaire_Saisie_Initialiser()
        ElseIf p_Mode = eModeSaisie.eModeSaisie_Duplication Then
            Formulaire_Saisie_Dupliquer(CStr(p_CodeDonnee))
        Else
            Formulaire_Saisie_Charger(p_CodeDonnee)
        End If

        ' Marked as loaded only after the controls hold the record data.
        _FormulaireCharge = True

        If Me.txt_Cod.CanFocus Then
            Me.ActiveControl = txt_Cod
        End If
        Return True
    End Function

    Protected Overrides Sub Formulaire_Agencer()
        ' The code is read-only unless creating or duplicating; in modify mode the inner test is
        ' False, and False = False gives True.
        Me.txt_Cod.ReadOnly = ((_ModeSaisie = eModeSaisie.eModeSaisie_Creation OrElse Me._ModeSaisie = eModeSaisie.eModeSaisie_Duplication) = False)

        ' Delete mode also locks the label and both colour buttons.
        If _ModeSaisie = eModeSaisie.eModeSaisie_Supprimer Then
            Me.txt_Lib.ReadOnly = True
            Me.txt_Couleur.RbtnEnabled = False
            Me.txt_Couleur.Rbtn2Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any pending record is cancelled and unloaded before a blank one is added; if Ajouter fails,
    ''' Close is requested.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Initialiser()
        _oClassGestion.Annuler()
        _oClassGestion.Decharger()

        If Not _oClassGestion.Ajouter("") Then
            Me.Close()
        End If

        Me._SaisieEnregistree = False

        txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)
        txt_Cod.BoxText = ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE
        txt_Lib.BoxText = ClasseGestion.Enregistrement.LIB_GROUPE_RESSOURCE


        ' Keeping the new record's colour here means the second colour button reverts to it,
        ' unless it is white.
        _Couleur_Initiale = System.Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)

        Me.txt_Cod.Focus()

    End Sub

    ''' <summary>
    ''' Resetting to White after a load makes the first click on the second colour button fetch the
    ''' next colour instead of reverting.
    ''' </summary>
    Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)
        MyBase.Formulaire_Saisie_Charger(p_Code)

        _Couleur_Initiale = Color.White
    End Sub

    ''' <summary>
    ''' The base check runs first; the controls are compared with the record only when one is
    ''' loaded, and any pending change in the management object also counts.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Modification() As Boolean
        If MyBase.Formulaire_Saisie_Modification Then
            Return True
        End If

        If _oClassGestion.EstCharger Then
            If _oClassGestion.EstNouveau Then
                'check champs
                If Me.txt_Cod.BoxText <> ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE Then Return True
                If Me.txt_Lib.BoxText <> ClasseGestion.Enregistrement.LIB_GROUPE_RESSOURCE Then Return True
                If Me.txt_Couleur.BoxRoBackColor <> System.Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR) Then Return True
            Else
                If Me.txt_Cod.BoxText <> ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE OrElse Me.txt_Lib.BoxText <> ClasseGestion.Enregistrement.LIB_GROUPE_RESSOURCE OrElse Me.txt_Couleur.BoxRoBackColor <> System.Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR) Then
                    Return True
                End If
            End If
        End If
        If ClasseGestion.EstModifie Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Form values are copied into the record before validation. Message events are turned off so
    ''' the error comes back through p_strMessage, and they are turned back on in both outcomes.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        f_Positionne_Donnees_Enregistrement()

        ClasseGestion.Active_Evenement_Message = False

        Dim NumChampSaisieIncomplete As Integer
        If Not ClasseGestion.Valider(NumChampSaisieIncomplete) Then
            ' Field 1 focuses the code box and field 2 the label box; any other number leaves
            ' focus unchanged.
            Select Case NumChampSaisieIncomplete
                Case 1 : Me.txt_Cod.Focus()
                Case 2 : Me.txt_Lib.Focus()
            End Select
            ClasseGestion.Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False
        End If
        ClasseGestion.Active_Evenement_Message = True

        Return True
    End Function

    ''' <summary>
    ''' Validate commits pending edits so BoxText is current; colours are compared as ARGB integers.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean
        Me.txt_Cod.Validate()
        Me.txt_Lib.Validate()

        If ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then Return True

        If ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE <> Me.txt_Cod.BoxText Then Return True
        If ClasseGestion.Enregistrement.LIB_GROUPE_RESSOURCE <> Me.txt_Lib.BoxText Then Return True

        If ClasseGestion.EstModifie Then Return True

        Return False
    End Function

    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        Me.txt_Cod.Validate()
        Me.txt_Lib.Validate()

        ' The code is written only when it was editable, that is in creation or duplication, and
        ' it is trimmed like the label.
        If Me._ModeSaisie = eModeSaisie.eModeSaisie_Creation Or Me._ModeSaisie = eModeSaisie.eModeSaisie_Duplication Then ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE = Me.txt_Cod.BoxText.Trim

        ' Stored as a signed ARGB integer; opaque white, for example, is 0xFFFFFFFF, which is -1.
        ClasseGestion.Enregistrement.COULEUR = Me.txt_Couleur.BoxRoBackColor.ToArgb
        ClasseGestion.Enregistrement.LIB_GROUPE_RESSOURCE = Me.txt_Lib.BoxText.Trim

    End Sub

    ''' <summary>
    ''' The reverse of f_Positionne_Donnees_Enregistrement; the integer is rebuilt into a Color with
    ''' FromArgb.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        Me.txt_Couleur.BoxRoBackColor = System.Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)
        Me.txt_Cod.BoxText = ClasseGestion.Enregistrement.COD_GROUPE_RESSOURCE
        Me.txt_Lib.BoxText = ClasseGestion.Enregistrement.LIB_GROUPE_RESSOURCE


    End Sub
#End Region

#Region "Evènements des contrôles"
    ' Actions pour ouvrir le colorpicker
    Private Sub Action_Ouvrir_ColorPicker()

        ' The picker opens on the current colour and palette; only OK changes the box, and Using
        ' disposes the dialog.
        Using oColorpicker As New CalreVo.Kernel.frmColorPicker
            oColorpicker.StartPosition = FormStartPosition.CenterScreen
            oColorpicker.ShowInTaskbar = False
            oColorpicker.Formulaire_Configurer(Me._oPalette, Me.txt_Couleur.BoxRoBackColor)

            If oColorpicker.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.txt_Couleur.BoxRoBackColor = oColorpicker.CouleurChoisie
            End If
        End Using
    End Sub
   
    ''' <summary>
    ''' The first right button opens the colour picker.
    ''' </summary>
    Private Sub txt_Couleur_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        Action_Ouvrir_ColorPicker()
    End Sub

    ''' <summary>
    ''' When no reference colour is set, the next colour comes from the management object and
    ''' becomes the reference; otherwise the button restores the reference. Example: after a load,
    ''' the first click gets colour C, the user then picks blue, and the next click brings back C.
    ''' </summary>
    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click
        If _Couleur_Initiale.ToArgb = Color.White.ToArgb Then


            txt_Couleur.BoxRoBackColor = ClasseGestion.Get_Couleur_Suivante
            _Couleur_Initiale = Me.txt_Couleur.BoxRoBackColor

        Else

            ' The colour is assigned only when it differs, so an unchanged box is left untouched.
            If txt_Couleur.BoxRoBackColor <> _Couleur_Initiale Then

                txt_Couleur.BoxRoBackColor = _Couleur_Initiale
            End If
        End If
    End Sub
#End Region
End Class
