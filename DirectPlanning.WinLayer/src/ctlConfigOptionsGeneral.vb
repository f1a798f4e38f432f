''' <summary>
''' Edits three application-wide user settings: interface language, reopening the last planning at
''' startup, and automatic update checks. Controle_Initialiser fills the language list and
''' Controle_Localiser sets the label texts. Controle_Charger copies the stored values from
''' Bag.UserGlobalSettings into the controls, and Controle_Sauvegarder writes them back. The
''' planning argument is only passed on to the base class.
''' </summary>
Public Class ctlConfigOptionsGeneral
    Inherits ctlConfigBase

#Region "Events ----------------------------------------------------------------------------"
    Public Sub New(ByRef p_obag As claBag)
        ' Cet appel est requis par le concepteur Windows Form.
        MyBase.New(p_obag)
        InitializeComponent()
    End Sub

    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        ' The same key is kept as the localisation code and used to fetch the title, so both refer
        ' to one text.
        _strCode_Localisation = "_#2852"
        _STRTitre = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#2852", "Options générales")

        ' The list is filled here, before Controle_Charger sets SelectedKey, so that the stored
        ' language key has an entry to match.
        cbo_Langues.Fill(Me.Bag.Local.Language)

    End Sub

    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()

        ln_Langues.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1259", "Langue")
        ln_Options.Text = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1260", "Lancement de DirectPlanning")

        cbo_Langues.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1261", "Langage")
        chk_Dernier_Planning.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1262", "Au lancement de DirectPlanning, ouvrir automatiquement le dernier planning consulté.")
        chk_Recherche_Update.LabelText = Me.Bag.Local.GetText(My.Resources.ID_RES, "_#1263", "Rechercher automatiquement les mises à jour.")


    End Sub

    Public Overrides Function Controle_Valider(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        ' The base result is ignored; nothing on this page can fail validation, so True is always
        ' returned.
        MyBase.Controle_Valider(_oPlanning)

        Return True

    End Function

    Public Overrides Function Controle_Charger(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)

        ' Each setting read here is written back by the matching line in Controle_Sauvegarder, so
        ' loading and saving touch the same three entries.
        cbo_Langues.SelectedKey = Me.Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.LangueID)
        chk_Dernier_Planning.Checked = Me.Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.OuvrirPlanningID)
        chk_Recherche_Update.Checked = Me.Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.RechercherMAJ)

        Return True

    End Function

    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        Me.Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.LangueID, cbo_Langues.SelectedKey)
        Me.Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.OuvrirPlanningID, chk_Dernier_Planning.Checked)
        Me.Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.RechercherMAJ, chk_Recherche_Update.Checked)

        Return True

    End Function

#End Region

End Class
