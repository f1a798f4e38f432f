' Shows a read-only detail view of one recorded session, taken from a dsSysSession dataset row.
' The claBag constructor stores the localization object and sets every caption; the caller then
' passes the dataset and a session id to Formulaire_Configurer, which finds the row and fills the
' controls, including the session type and user name read from parent rows. Escape or the close
' button dismisses the form. Formulaire_Configurer must follow the claBag constructor, because
' loading builds the window title through _oLocal, which the parameterless constructor never sets.
#Region "Imports"
Imports System.Windows.Forms
Imports DirectPlanning.AppData
Imports CalreVo.Kernel

#End Region

Public Class frmAdminDetailSession

#Region "Attributs Privés"
    ''' <summary>
    ''' Supplied by the constructor; its Local member is the localization object kept in _oLocal.
    ''' </summary>
    Private _oBag As claBag
    Private _oLocal As ClaLocalisation

    ''' <summary>
    ''' Dataset, session id and matching row are all set by Formulaire_Configurer and read by
    ''' Session_Saisie_Charger.
    ''' </summary>
    Private ds_Session As dsSysSession
    Private _Id_Session As Integer
    Private row_DetailSession As dsSysSession.SYS_SESSIONRow

    Private _FormulaireCharge As Boolean = False
    Private _ModeSaisie As eModeSaisie

#End Region

#Region "Constructeurs"


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Formulaire_Initialiser()
    End Sub


    ''' <summary>
    ''' _oLocal is assigned before Formulaire_Localiser runs because that method reads it, and
    ''' InitializeComponent comes first so the controls being captioned already exist.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        _oBag = p_oBag
        _oLocal = p_oBag.Local
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Formulaire_Initialiser()
        Formulaire_Localiser()
    End Sub

#End Region

#Region "Méthodes Contrôles"

    ''' <summary>
    ''' Catch KeyDown 
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Any key other than Escape is ignored here.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#End Region

#Region "Méthodes Privées"

    '''<summary>
    '''Initialiser le formulaire à son ouverture
    '''</summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' Localise très explicitement le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()

        ' Each caption is fetched with the resource id, a key and the French text given as the
        ' third argument.
        tap_Generale.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1540", "Général")

        tap_Events.Text = _oLocal.GetText(My.Resources.ID_RES, "_#3283", "Evénements de la session")

        txt_type_session.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2384", "Type de la session")
        txt_nom_machine.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2385", "Nom de la machine")
        txt_UserName.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2386", "Nom de l'utilisateur")
        chk_session_terminee.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2804", "Session terminée")
        chk_Erreur.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2805", "Session terminée en erreur")
        txt_message_erreur.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2373", "Message d'erreur")

        dat_date_debut.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2806", "Date début session")
        dat_date_fin.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2387", "Date fin session")
        dat_derniere_sauvegarde.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2807", "Date dernière sauvegarde")
        dat_dernier_import.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#2388", "Date dernier import")
        txt_duree.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#0650", "Durée")
        txt_Nb_Sauvegardes.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#3284", "Nombre de sauvegardes")
        txt_Nb_Imports.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#3285", "Nombre d'imports")

        btn_OK.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")

    End Sub

    ''' <summary>
    ''' Returns False and leaves the controls empty when no row has this id; otherwise loads the row
    ''' and returns True.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_ds_session As dsSysSession, ByVal p_id_session As Integer) As Boolean


        ds_Session = p_ds_session
        _Id_Session = p_id_session

        ' The typed dataset lookup by primary key yields Nothing when the id is absent, which the
        ' test below relies on.
        row_DetailSession = ds_Session.SYS_SESSION.FindByID_SESSION(_Id_Session)

        If row_DetailSession Is Nothing Then
            ' session introuvable (pas normal)
            Return False
        Else
            Session_Saisie_Charger()
            Return True
        End If

    End Function

    ''' <summary>
    ''' Charger les informations de la session sélectionnée
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Session_Saisie_Charger()


        ' With a caption of "Session" and id 42, the title becomes "Session #42".
        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2389", "Session") & " #" & row_DetailSession.ID_SESSION

        Dim row_type_session As dsSysSession.TYPE_SESSIONRow
        Dim row_user_session As dsSysSession.SYS_USERRow

        With row_DetailSession

            ' nom de la machine
            txt_nom_machine.BoxText = .MACHINE_NAME

            ' session terminée ?
            chk_session_terminee.Checked = .FLAG_SESSION_TERMINEE

            ' session terminée en erreur ?
            chk_Erreur.Checked = .FLAG_SESSION_TERMINEE_EN_ERREUR

            ' date début session
            dat_date_debut.BoxDate = .DATE_DEBUT
            ' date fin session
            If Not .IsDATE_FINNull Then
                ' The end date and the duration are filled only when DATE_FIN is set, so an open
                ' session shows neither.
                dat_date_fin.BoxDate = .DATE_FIN
                ' durée de la session
                txt_duree.BoxText = DateDiff(Microsoft.VisualBasic.DateInterval.Minute, .DATE_DEBUT, .DATE_FIN)
            End If

            ' date derniere sauvegarde
            If Not .IsDATE_DERNIERE_SAUVEGARDENull Then dat_derniere_sauvegarde.BoxDate = .DATE_DERNIERE_SAUVEGARDE

            ' date dernier import
            If Not .IsDATE_DERNIER_IMPORTNull Then dat_dernier_import.BoxDate = .DATE_DERNIER_IMPORT

            ' message erreur
            txt_message_erreur.BoxText = .MESSAGE_ERREUR

            ' Nombre d'imports
            txt_Nb_Imports.Value = row_DetailSession.NB_IMPORTS

            ' Nombre de sauvegardes
            txt_Nb_Sauvegardes.Value = row_DetailSession.NB_SAUVEGARDES

            ' chargement des evenements de la session
            txt_Events.Text = row_DetailSession.MEMO_SESSION.Trim

        End With


        ' Parent rows are reached through the named relations; a session with no linked type or
        ' user row leaves that box empty instead of failing.
        row_type_session = row_DetailSession.GetParentRow("TYPE_SESSION_SYS_SESSION")
        If Not row_type_session Is Nothing Then
            txt_type_session.BoxText = row_type_session.LIB_TYPE_SESSION
        End If

        row_user_session = row_DetailSession.GetParentRow("SYS_USER_SYS_SESSION")
        If Not row_user_session Is Nothing Then
            txt_UserName.BoxText = row_user_session.NOM_PRENOM_USER
        End If


    End Sub

    ''' <summary>
    ''' The close button only closes the form; nothing is written back to the dataset.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_OK.Click
        Me.Close()
    End Sub

#End Region

End Class
