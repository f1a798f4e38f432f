' Tells the user that a newer version is available and offers to open the vendor's download page
' in the default browser. The constructor stores the shared bag and localizes the fixed captions.
' The caller must then call Formulaire_Configurer with the available version to fill in the
' version labels and show or hide the opt-out checkbox. Both buttons save the opt-out choice
' before hiding the form.
Imports CalreVo.Kernel

Public Class frmMiseAJourDisponible
    Inherits System.Windows.Forms.Form

    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)
        _oBag = p_oBag
        _oPlanning = p_oPlanning
        InitializeComponent()
        Call Formulaire_Initialise()
        Call Formulaire_Localise()

    End Sub

    ''' <summary>
    ''' Fills each %n placeholder with the version parts in argument order, so each label shows its
    ''' numbers in the order they are passed.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Version As System.Version)
        Me.lbl_Version_Actuelle.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2179", "Vous disposez actuellement de la version %1.%2.%3.%4.", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Resources.Revision, My.Application.Info.Version.Build)
        Me.lbl_Version_Disponible.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2180", "La mise à jour disponible est en version %1.%2.%3.%4.", p_Version.Major, p_Version.Minor, p_Version.Build, p_Version.Revision)
        Me.lbl_Telecharger.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2181", "Voulez-vous ouvrir votre navigateur sur le site web Direct Planning pour y télécharger la dernière version ?")
        Me.lbl_MajAutomatique.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2182", "La recherche automatique des mises à jour est activée.")
        ' The opt-out checkbox and its label appear only while automatic update search is enabled,
        ' because there is nothing to switch off otherwise.
        If _oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.seekUpdate) Then
            Me.lbl_MajAutomatique.Visible = True
            Me.chk_Desactive_MAJ.Visible = True
        Else
            Me.lbl_MajAutomatique.Visible = False
            Me.chk_Desactive_MAJ.Visible = False
        End If

    End Sub
    Private Sub Formulaire_Initialise()

    End Sub

    Private Sub Formulaire_Localise()

        Me.lbl_MajDisponible.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2183", "Une mise à jour de Direct Planning est disponible sur le site web de l'éditeur.")
        Me.chk_Desactive_MAJ.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2184", "A l'avenir, ne plus rechercher automatiquement les mises à jour.")
        Me.btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1659", "Non")
        Me.btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2185", "Oui, ouvrir le site web Direct Planning")
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2186", "Mise à jour disponible")

    End Sub
    Private Sub Enregistre_Preference()
        ' This can only turn the search off. Leaving the box unchecked never turns it back on.
        If Me.chk_Desactive_MAJ.Checked Then
            _oBag.UserGlobalSettings.Set_Valeur(eUserGlobalSettings.seekUpdate, False)
        End If
    End Sub
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Call Enregistre_Preference()
        ' An activated evaluation opens the plain site. Otherwise the download page URL carries
        ' the language, the workstation key, the machine name and the domain name as query values.
        If _oBag.Licence.LicenceManager.Eval.Activee Then
            System.Diagnostics.Process.Start("http://www.vendor-site.example/")
        Else
            System.Diagnostics.Process.Start(String.Concat("http://www.vendor-site.example/", _oBag.Local.Language, "/direct-planning-download-links/?key=", _oBag.Licence.LicenceManager.ClePoste.CP, "&machinename=", _oBag.Licence.LicenceManager.ClePoste.MachineName, "&domainname=", _oBag.Licence.LicenceManager.ClePoste.DomainName))

        End If
        ' The form is hidden, not closed or disposed, so the caller still holds the instance.
        Me.Hide()
    End Sub
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Call Enregistre_Preference()
        Me.Hide()
    End Sub
End Class
