' Provides the options page for choosing the spreadsheet program, Excel or OpenOffice Calc, and a
' default date format for each. These values live in Bag.UserGlobalSettings rather than in the
' planning, so the _oPlanning argument only reaches the base calls. The choice is stored as a
' flag: 1 means OpenOffice, and any other value means Excel. Both date formats are copied as plain
' strings between the text boxes and the settings. Controle_Valider accepts every input.
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel
Imports CalreVo.Tools

Public Class ctlConfigOptionsExcel

    Public Sub New(ByRef p_obag As clabag)
        MyBase.new(p_obag)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel de InitializeComponent().

    End Sub

    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        _strCode_Localisation = "_#2851"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2851", "Options tableurs")
    End Sub

    
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        grp_Tableur.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1256", "Choix du tableur")
        ' The product names are not localised. They fill the %1 placeholder of the group titles
        ' below, so they must be set before those lines.
        rad_Excel.Text = "Microsoft Excel"
        rad_OpenOffice.Text = "OpenOffice Calc"
        grp_Excel.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1257", "Configuration %1", rad_Excel.Text)
        txt_Excel_DateDefaut.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1258", "Format pour la date par défaut")
        grp_oo.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1257", "Configuration %1", rad_OpenOffice.Text)
        ' Both groups show the same label, so the Excel text is reused instead of being looked up
        ' again.
        txt_OpenOffice_DateDefaut.LabelText = txt_Excel_DateDefaut.LabelText

    End Sub

    Public Overrides Function Controle_Valider(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Valider(_oPlanning)
        Return True
    End Function

    Public Overrides Function Controle_Charger(ByRef _oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)
        ' Both buttons are cleared first, so exactly one is checked after the If below.
        rad_Excel.Checked = False
        rad_OpenOffice.Checked = False

        '---------------------------------------------------------------
        'Ces deux radios boutons sont dépendants l'un de l'autre
        'Ce sont les cases à cocher de type radio dans la pratique:
        'Un seul des deux peut être coché.
        '---------------------------------------------------------------
        Dim oUse As Object = Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.US_ScrIn)
        ' oUse is an Object compared by late binding. Nothing counts as 0, so a missing value,
        ' like 0 or 2, selects Excel.
        If oUse = 1 Then
            rad_OpenOffice.Checked = True
        Else
            rad_Excel.Checked = True
        End If

        txt_Excel_DateDefaut.BoxText = CStr(Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.US_ScrInDtFmtd))
        txt_OpenOffice_DateDefaut.BoxText = CStr(Bag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.US_ScrInOoDtFmtd))

        Return True
    End Function

    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As ClaAppPlanning) As Boolean
        ' The radio state is written back as the 1/0 flag that Controle_Charger tests.
        If rad_OpenOffice.Checked Then
            Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.US_ScrIn, 1)
        Else
            Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.US_ScrIn, 0)
        End If

        ' The formats are saved exactly as typed, with no check on the text.
        Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.US_ScrInDtFmtd, txt_Excel_DateDefaut.BoxText)
        Bag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.US_ScrInOoDtFmtd, txt_OpenOffice_DateDefaut.BoxText)

        Return True
    End Function

End Class
