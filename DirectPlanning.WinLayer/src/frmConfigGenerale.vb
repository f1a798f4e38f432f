' Builds the general planning configuration window. The constructor fills the inherited side menu
' with one entry per settings section and records the position each entry received.
' f_Creation_Controle maps a chosen position back to its section and passes a new settings control
' to f_AfficheControle. Formulaire_Saisie_Enregistrer can ask for confirmation, then saves through
' Formulaire_Sauvegarder using the planning kept at construction. verrouilleFormulaire enables or
' disables the side menu.
Imports DirectPlanning.AppLayer


Public Class frmConfigGenerale
    Inherits frmAdvConfigRoot

    ''' <summary>
    ''' Each of these fields holds the value returned by _oMenuListe.Add for one section.
    ''' f_Creation_Controle compares the selected index against them, so they are filled before any
    ''' section is shown.
    ''' </summary>
    Dim _intMenuGeneral As Integer
    Dim _intMenuRessource As Integer
    Dim _intMenuTaches As Integer
    Dim _intMenuMarqueurs As Integer
    Dim _intMenuAlertes As Integer
    Dim _intMenuImport_Export As Integer
    Dim _intMenu_Export As Integer
    Dim _intMenuAvancer As Integer
    Dim _intMenuSauvegarde As Integer
    Dim _intMenu_AidePlannif As Integer

    Public Sub New(ByRef p_obag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)
        MyBase.New(p_obag)

        InitializeComponent()

        ' Stored before the menu is built because Mode_Service and Type_Planning decide which
        ' labels and entries are added below.
        _oPlanning = p_oPlanning
        ' Menu FROM
        Dim a_mn As New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1540", "Général"))
        _intMenuGeneral = _oMenuListe.Add(a_mn)
        ' The general section is flagged active because it is the one displayed at the end of the
        ' constructor.
        _oMenuListe.ListeElement(_intMenuGeneral).Actif = True
        ' In service mode the resource section is labelled as resources, otherwise as machines.
        ' Both labels lead to the same index field and the same control.
        If _oPlanning.Mode_Service Then
            a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#0199", "Ressource"))
            _intMenuRessource = _oMenuListe.Add(a_mn)
        Else
            a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1541", "Machines"))
            _intMenuRessource = _oMenuListe.Add(a_mn)
        End If
        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1054", "Tâches"))
        _intMenuTaches = _oMenuListe.Add(a_mn)
        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1542", "Marqueurs"))
        _intMenuMarqueurs = _oMenuListe.Add(a_mn)
        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1543", "Alertes"))
        _intMenuAlertes = _oMenuListe.Add(a_mn)
        ' The planning aid entry is added only for plannings that are not pure scheduling. When it
        ' is skipped, _intMenu_AidePlannif keeps the Integer default of 0.
        If _oPlanning.Type_Planning <> eTypePlanning.ORDONANCEMENT_PURE Then
            a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#3270", "Aide à la planification"))
            _intMenu_AidePlannif = _oMenuListe.Add(a_mn)
        End If

        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1544", "Import Automatique"))
        _intMenuImport_Export = _oMenuListe.Add(a_mn)
        ' ajout export automatique
        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#2916", "Export Automatique"))
        _intMenu_Export = _oMenuListe.Add(a_mn)

        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1545", "Copies de sauvegarde"))
        _intMenuSauvegarde = _oMenuListe.Add(a_mn)
        a_mn = New MenuItem(_oBag.Local.GetText(My.Resources.ID_RES, "_#1546", "Options avancées"))
        _intMenuAvancer = _oMenuListe.Add(a_mn)

        ' Shows the general section first, and _FormulaireCharge is set only after that first
        ' control has been displayed.
        f_Creation_Controle(_intMenuGeneral)
        _FormulaireCharge = True
        a_mn = Nothing
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Configurer
    '
    ' Description : Configure le formulaire en mode modification
    ' Paramètres : 
    '---------------------------------------------------------------------------------------
    '
    Public Overloads Function Formulaire_Configurer() As Boolean

        ' Always opens the form in model edit mode and returns True whatever the base call
        ' returns.
        Call MyBase.Formulaire_Configurer(eModeSaisie.MODIF_MODELE)

        Return True
    End Function


    '---------------------------------------------------------------------------------------
    ' Procedure : GetTitre
    '
    ' Description : Retourne le titre localisé du formulaire
    ' Paramètres : 
    '---------------------------------------------------------------------------------------
    '
    Protected Overrides Function GetTitre() As String
        ' Code_Localisation is the lookup key and Titre the fallback text when no translation is
        ' found.
        Return _oBag.Local.GetText(My.Resources.ID_RES, Code_Localisation, Titre)
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Localiser
    '
    ' Description : Localise le formulaire
    ' Paramètres : 
    '---------------------------------------------------------------------------------------
    '
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

    End Sub
    Public Function Formulaire_Charger(ByVal p_Planning As AppLayer.ClaAppPlanning) As Boolean

        Return True
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : Formulaire_Saisie_Enregistrer
    '
    ' Description : Lance des fonctions d'enregistrement
    '
    ' Paramètres : 
    '---------------------------------------------------------------------------------------
    '
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2507", "Configuration générale du planning")

        ' With p_Confirmer False the question is skipped. Any answer other than Yes returns False
        ' before anything is saved.
        If p_Confirmer AndAlso
           MessageBox.Show(Me,
                           _oBag.Local.GetText(My.Resources.ID_RES, "_#1530", "Etes-vous sûr de vouloir enregistrer ces valeurs ?"),
                           _oBag.Local.GetText(My.Resources.ID_RES, "_#1547", "Configuration générale"),
                           MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return False

        ' The result is exactly that of Formulaire_Sauvegarder on the planning given to the
        ' constructor.
        If Formulaire_Sauvegarder(_oPlanning) Then Return True
        Return False
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : f_Creation_Controle
    '
    ' Description : Définit les contrôles à instancier
    ' Paramètres : p_index
    '---------------------------------------------------------------------------------------
    '
    Protected Overrides Function f_Creation_Controle(ByVal p_index As Integer) As Boolean

        Dim _ret As Boolean = True

        ' Select Case takes the first Case whose value matches. If two fields hold the same index,
        ' for example the unset planning aid field at 0, the earlier section wins. An index
        ' matching no field leaves _ret True and creates no control.
        Select Case p_index
            Case _intMenuGeneral
                _ret = f_AfficheControle(p_index, New ctlConfigGeneral(_oBag))
            Case _intMenuRessource
                _ret = f_AfficheControle(p_index, New ctlConfigRessource(_oBag))
            Case _intMenuTaches
                _ret = f_AfficheControle(p_index, New ctlConfigTaches(_oBag))
            Case _intMenuMarqueurs
                _ret = f_AfficheControle(p_index, New ctlConfigMarqueurs(_oBag))
            Case _intMenuAlertes
                _ret = f_AfficheControle(p_index, New ctlConfigAlertes(_oBag))
            Case _intMenuImport_Export
                _ret = f_AfficheControle(p_index, New ctlConfigImportExport(_oBag))
            Case _intMenuAvancer
                _ret = f_AfficheControle(p_index, New ctlConfigOptions(_oBag))
            Case _intMenuSauvegarde
                _ret = f_AfficheControle(p_index, New ctlConfigSauvegarde(_oBag))
            Case _intMenu_Export
                _ret = f_AfficheControle(p_index, New ctlConfigExport(_oBag))
            Case _intMenu_AidePlannif
                _ret = f_AfficheControle(p_index, New ctlConfigAidePlanification(_oBag))
        End Select
        Return _ret
    End Function


    ''' <summary>
    ''' Only the side menu's Enabled state changes here, which stops the user from switching
    ''' sections; this method does not touch the displayed control.
    ''' </summary>
    Public Overrides Sub verrouilleFormulaire(ByVal p_Actif As Boolean)
        _oMenuListe.Enabled = p_Actif
    End Sub
End Class
