' Shows a dialog where the user chooses between this computer and another server for database
' administration, and exposes the choice through Selection_Local and Serveur once it closes. The
' constructor taking a claBag is the one that stores the bag and localises the captions.
' Formulaire_Configurer can then force remote-only mode by hiding the local option. The server
' list is filled the first time the combo drops down while the remote option is checked, and OK
' refuses a remote choice whose server name is empty.
Imports CalreVo.Kernel

Public Class frmAdminSelectionServeur

    Private _strServeur As String = CStr(False)
    Private _blnDistantUniquement As Boolean = False
    Private _oServeur As claBaseSQLSERVER
    Private _obag As DirectPlanning.claBag
    Private _blnListeChargee As Boolean

    Public ReadOnly Property Selection_Local() As Boolean
        Get
            ' Reads the radio button at call time, so the caller gets the state the dialog was
            ' closed with.
            Selection_Local = rdo_Serveur_Local.Checked
        End Get
    End Property

    Public ReadOnly Property Serveur() As String
        Get
            ' Returns the combo's current text, which is empty when nothing has been chosen;
            ' btn_OK_Click relies on this to reject an empty remote choice.
            Serveur = cbo_Liste_Serveurs.Text
        End Get
    End Property


    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _oServeur = New claBaseSQLSERVER
    End Sub

    Public Sub New(ByRef p_oBag As DirectPlanning.claBag)

        ' créer ressources

        Call Me.New()
        ' The bag must be stored before Formulaire_Localiser runs, since every caption is fetched
        ' through _obag.Local.
        _obag = p_oBag

        ' mettre blnListeChargee à false
        _blnListeChargee = False

        ' localiser le formulaire
        Call Formulaire_Localiser()

    End Sub

    ''' <summary>
    ''' Call after construction and before showing; passing False changes no control, while True
    ''' also checks the remote option, which enables the combo through its CheckedChanged handler.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_blnDistantUniquement As Boolean)
        _blnDistantUniquement = p_blnDistantUniquement
        If _blnDistantUniquement = True Then
            rdo_Serveur_Local.Visible = False
            rdo_Serveur_Distant.Checked = True
        End If

    End Sub

    Private Sub Formulaire_Localiser()

        Me.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#2809", "Accès à l'administration des bases")
        lbl_Titre.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#3305", "Sélectionnez le serveur sur lequel vous désirez vous connecter.")
        rdo_Serveur_Local.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#3306", "Cet ordinateur")
        rdo_Serveur_Distant.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#3307", "Un autre serveur :")

    End Sub

    ''' <summary>
    ''' Brackets the server scan with the progress display, and clears the combo first so the list
    ''' is rebuilt from scratch.
    ''' </summary>
    Private Sub f_Charge_Liste_Serveur()
        Dim oListSQLSERVER As claCollectionSQLSERVER
        Dim objServeurSource As claInstanceSQLSERVER

        ' initialiser la progression
        _obag.Progression.Start()
        _obag.Progression.Titre = _obag.Local.GetText(My.Resources.ID_RES, "_#2301", "Administration des bases %1", "DirectPlanning 2")
        _obag.Progression.ModifierProgression1(0, _obag.Local.GetText(My.Resources.ID_RES, "_#3308", "Recherche des serveurs disponibles"))

        ' constituer la liste des serveurs
        oListSQLSERVER = New claCollectionSQLSERVER()
        cbo_Liste_Serveurs.Items.Clear()

        ' constituer la listedes serveurs
        For Each objServeurSource In oListSQLSERVER.Instances()
            ' on ajoute uniquement les instances correspondant à une installation standard
            If (objServeurSource.NomInstance = "SQLEXPRESS_VSW") Then
                ' Only the server name is kept, so the combo holds the names of machines that run
                ' an instance with that exact name.
                cbo_Liste_Serveurs.Items().Add(objServeurSource.NomServeur)
            End If
        Next


        _obag.Progression.Stop()

        oListSQLSERVER = Nothing

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' A local choice skips the check; a remote choice with empty text shows an error and
        ' leaves the dialog open.
        If rdo_Serveur_Distant.Checked() = True AndAlso Me.Serveur() = String.Empty Then
            MessageBox.Show(_obag.Local.GetText(My.Resources.ID_RES, "_#3309", "Vous devez sélectionner un serveur."), _
                            "DirectPlanning 2", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub


    Private Sub rdo_Serveur_Distant_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo_Serveur_Distant.CheckedChanged
        ' Keeps the server combo usable only while the remote option is checked.
        cbo_Liste_Serveurs.Enabled = rdo_Serveur_Distant.Checked
    End Sub

    Private Sub cbo_Liste_Serveurs_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Liste_Serveurs.DropDown

        ' The flag limits the scan to one per dialog instance, and nothing is scanned while the
        ' local option is checked.
        If (rdo_Serveur_Distant.Checked() = True) AndAlso (_blnListeChargee = False) Then
            f_Charge_Liste_Serveur()
            _blnListeChargee = True
        End If

    End Sub
End Class
