' Runs a background polling loop for an open planning. Every two minutes it watches a folder for
' new CSV import files, reads lock and user-notification state, reminds about unsaved changes or
' signals a needed refresh, and performs hourly autosave backups and twelve-hourly purges of old
' backups and import history. The worker never touches controls itself: each finding goes through
' a private delegate whose target raises one of the public events synchronously on the worker
' thread, so handlers must marshal to the UI on their own. State carried between passes lives in
' fields (import watermark, suspension flag, cancellation source) and in Static locals of the
' check functions, which persist for the life of the instance. StartProcessusTraitement begins
' polling after stopping any earlier loop, and StopProcessusTraitement ends it and resets the
' import watermark.
Imports CalreVo.Kernel
Imports DirectPlanning.DataLayer
Imports DirectPlanning.AppLayer
Imports System.Threading
Imports DirectPlanning.Tools
Imports System.Collections.Concurrent
Imports System.IO

Public Class claTraitement : Implements IDisposable
    ''' <summary>
    ''' Used here only to fetch localized texts through Local.GetText for the session memo and error
    ''' messages.
    ''' </summary>
    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' Latest LastWriteTimeUtc seen among the import files; only a file written after it counts as
    ''' new, and MinValue makes every matching file new.
    ''' </summary>
    Private _dteImport As Date
    ''' <summary>
    ''' Task running Processus_Traitement; its Boolean result is not read in this class.
    ''' </summary>
    Private _thread As Task
    Private _clsToken As System.Threading.CancellationToken
    ''' <summary>
    ''' Cleared by Start and set by Stop; the loop reads it only after each five-second sleep, so a
    ''' stop takes effect within about that delay plus the time of a running pass.
    ''' </summary>
    Private _blnStopProcessus As Boolean
    ''' <summary>
    ''' Stop always sets this to Nothing, so each Start creates a fresh source and a cancelled token
    ''' is never reused.
    ''' </summary>
    Private ts As CancellationTokenSource

    ''' <summary>
    ''' When True the loop skips every pass but keeps advancing its two-minute clock, so work
    ''' resumes on the next tick after the flag is cleared.
    ''' </summary>
    Private _blnSystemeSupendu As Boolean

    Public Event AfficheFormulaire(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Notification(ByVal sender As Object, ByVal e As EventNotification)

    Public Event ChangeStatut(ByVal sender As Object, ByVal e As EventStatut)
    Public Event AfficheToolTip(ByVal sender As Object, ByVal e As EventNotification)
    Public Event AfficheMessage(ByVal sender As Object, ByVal e As EventNotification)
    Public Event AfficheMessageErreur(ByVal sender As Object, ByVal e As EventNotification)
    Public Event MiseEnEvidence(ByVal sender As Object, ByVal e As EventMiseEnEvidence)
    Public Event StatutPlanning(ByVal sender As Object, ByVal e As EventNotification)
    Public Event ActualiserPlanning(ByVal sender As Object, ByVal e As EventArgs)


    Public Const ID_MESSAGE_DIR_NOT_EXIST As String = "_#1143"
    Public Const ID_NOTIFICATION_NEW_IMPORT As String = "_#1144"
    Public Const ID_NOTIFICATION_LOCK_LOST As String = "_#1146"
    Public Const ID_STATUS_DISPO As String = "_#1147"
    Public Const ID_STATUS_MAINT As String = "_#1148"
    Public Const ID_STATUS_MODIF_ACCESBY As String = "_#1149"
    Public Const ID_TOOLTIP_REMIND_SAVE As String = "_#1150"
    Public Const ID_NOTIFICATION_ACTUALISE_PLAN As String = "_#1151"
    Public Const ID_MESSAGE_CREATE_COPY As String = "_#1152"
    Public Const ID_MESSAGE_SAVE_COPY As String = "_#1153"
    Public Const ID_MESSAGE_SAVE_COPY_ERR As String = "_#1154"
    Public Const ID_MESSAGE_EPURATION_SAVE_COPY As String = "_#1155"
    Public Const ID_MESSAGE_EPURATION_IMPORTS As String = "_#1157"
    Public Const ID_NOTIFICATION_TRY_ACCESS As String = "_#1159"
    ''' <summary>
    ''' Only stores references; no polling happens until StartProcessusTraitement is called.
    ''' </summary>
    Public Sub New(ByRef p_obag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        _oBag = p_obag 'pas de par Val Pour assurer une mise à jour dynamique en cas de changement
        _oPlanning = p_oPlanning
        _dteImport = Date.MinValue
        _blnSystemeSupendu = False

    End Sub

    ''' <summary>
    ''' Each delegate below targets a Delege_ method that only raises an event; Invoke runs it
    ''' synchronously on the calling thread, which here is the worker task.
    ''' </summary>
    Delegate Sub raiseAffiche()
    Dim _delAffiche As New raiseAffiche(AddressOf Delege_Affiche)
    Delegate Sub raiseActualiser(ByVal p_blnActualise As Boolean)
    Dim _delActualiser As New raiseActualiser(AddressOf Delege_Actualiser)
    Delegate Sub raiseNotification(ByVal p_dte As Date, ByVal p_str As String, ByVal p_str1 As String, ByVal p_str2 As String)
    Dim _delNotification As New raiseNotification(AddressOf Delege_Notification)
    Delegate Sub raiseStatut(ByVal p_Statut As eTabEtat)
    Dim _delStatut As New raiseStatut(AddressOf Delege_Statut)
    Delegate Sub raiseToolTip(ByVal p_str As String)
    Dim _delAfficheToolTip As New raiseToolTip(AddressOf Delege_ToolTip)
    Dim _delAfficheMessage As New raiseToolTip(AddressOf Delege_Message)
    Delegate Sub raiseStatutPlanning(ByVal p_str As String, ByVal p_str1 As String, ByVal p_str2 As String)
    ''' <summary>
    ''' The three strings are forwarded as message id, context (a method name or a path) and detail,
    ''' matching how the error calls below fill them.
    ''' </summary>
    Dim _delAfficheMessageErreur As New raiseStatutPlanning(AddressOf Delege_MessageErreur)
    Delegate Sub raiseMiseEnEvidence(ByVal p_intCodeControle As eMiseEnEvidence)
    Dim _delMiseEnEvidence As New raiseMiseEnEvidence(AddressOf Delege_MiseEnEvidence)

    Dim _delStatutPlanning As New raiseStatutPlanning(AddressOf Delege_StatutPlanning)

    Private Sub Delege_Affiche()


        RaiseEvent AfficheFormulaire(Me, EventArgs.Empty)

    End Sub
    Private Sub Delege_Actualiser(ByVal p_Bool As Boolean)


        ' The flag comes from the consultation-mode check: True when a newer save was detected,
        ' False when automatic refresh is on but nothing newer exists.
        RaiseEvent ActualiserPlanning(Me, New EventBoolean(p_Bool))

    End Sub
    Private Sub Delege_Notification(ByVal p_dte As Date, ByVal p_str As String, ByVal p_str1 As String, ByVal p_str2 As String)


        RaiseEvent Notification(Me, New EventNotification(p_dte, p_str, p_str1, p_str2))

    End Sub
    Private Sub Delege_Statut(ByVal p_eStatut As eTabEtat)


        RaiseEvent ChangeStatut(Me, New EventStatut(p_eStatut))

    End Sub
    Private Sub Delege_ToolTip(ByVal p_str As String)


        ' Only the first text slot is used, stamped with the local clock rather than the server
        ' date.
        RaiseEvent AfficheToolTip(Me, New EventNotification(Now, p_str, String.Empty, String.Empty))

    End Sub
    Private Sub Delege_Message(ByVal p_str As String)

        RaiseEvent AfficheMessage(Me, New EventNotification(Now, p_str, String.Empty, String.Empty))

    End Sub
    Private Sub Delege_MessageErreur(ByVal p_str As String, ByVal p_str1 As String, ByVal p_str2 As String)


        RaiseEvent AfficheMessageErreur(Me, New EventNotification(Now, p_str, p_str1, p_str2))

    End Sub

    Private Sub Delege_MiseEnEvidence(ByVal p_intCodeControle As eMiseEnEvidence)
        RaiseEvent MiseEnEvidence(Me, New EventMiseEnEvidence(p_intCodeControle))

    End Sub
    Private Sub Delege_StatutPlanning(ByVal p_str As String, ByVal p_str1 As String, ByVal p_str2 As String)


        RaiseEvent StatutPlanning(Me, New EventNotification(Now, p_str, p_str1, p_str2))

    End Sub
    ''' <summary>
    ''' Read by the worker loop on every iteration, so setting it True pauses passes without ending
    ''' the task.
    ''' </summary>
    Public Property Systeme_Suspendu() As Boolean
        Get
            Return _blnSystemeSupendu
        End Get
        Set(ByVal value As Boolean)

            _blnSystemeSupendu = value

        End Set
    End Property
    Public Sub StartProcessusTraitement()
        ' Stopping first cancels the previous token so an earlier loop ends at its next check
        ' instead of running alongside the new one.
        StopProcessusTraitement()
        _blnStopProcessus = False
        If ts Is Nothing Then ts = New CancellationTokenSource
        _clsToken = ts.Token
        ' The token stops the task if it is cancelled before it starts running. Once the loop is
        ' running, it ends through _blnStopProcessus, its own cancelled token (so a restart ends
        ' the previous loop), or by returning False. The Boolean result tells why it ended: True
        ' means a stop was requested, False means the planning was gone, closed or had no input
        ' mode.
        Dim clsToken As CancellationToken = _clsToken
        ' The lambda captures the local copy, so each loop keeps watching its own token even after
        ' a later start replaces _clsToken.
        _thread = Task.Factory.StartNew(Function() Processus_Traitement(clsToken), _clsToken, TaskCreationOptions.AttachedToParent)

    End Sub

    ''' <summary>
    ''' The token is cancelled, so the task does not start or its loop ends at its next check.
    ''' </summary>
    Public Sub StopProcessusTraitement()
        _blnStopProcessus = True

        If ts IsNot Nothing Then
            ts.Cancel()
            ts = Nothing
        End If
        ' Resetting the watermark means the next start reports the newest existing import file as
        ' new again.
        _dteImport = Date.MinValue

    End Sub

    Private Function Processus_Traitement(ByVal p_clsToken As CancellationToken) As Boolean

        Dim dteHorloge As Date

        ' MinValue makes the first iteration run a pass immediately.
        dteHorloge = Date.MinValue

        Do
            If _oPlanning IsNot Nothing Then

                ' The empty Then branch lets the loop go on; once the planning is closed or has no
                ' input mode, the loop returns False and the task finishes.
                If _oPlanning.Est_Ouvert AndAlso _oPlanning.ModeSaisie <> eModeSaisie.Aucun Then
                Else
                    Return False
                End If

                If dteHorloge < Now Then
                    If Not _blnSystemeSupendu Then
                        f_ExecuteProcessusTraitement()
                    End If
                    ' The next tick is measured from the end of the pass: a pass ending at
                    ' 10:00:03 sets the tick to 10:02:03, and with five-second sleeps the next
                    ' pass starts up to five seconds later.
                    dteHorloge = Now.Add(TimeSpan.FromMinutes(2))
                End If


            Else
                Return False
            End If

            ' The sleep bounds both polling granularity and how fast a stop request is noticed.
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(5))

        Loop Until _blnStopProcessus OrElse p_clsToken.IsCancellationRequested

        Return True

    End Function

    ''' <summary>
    ''' The five checks run in this order on every pass and their results are ignored; an exception
    ''' in one skips the remaining checks until the next pass.
    ''' </summary>
    Private Sub f_ExecuteProcessusTraitement()
        Try
            If _oPlanning IsNot Nothing Then
                ' Checks run only while the planning Statut is Aucun; any other status skips the
                ' whole pass.
                If _oPlanning.Est_Ouvert AndAlso _oPlanning.Statut = eStatutPlanning.Aucun Then
                    If f_ProcessusTraitement_Test_Import() Then
                    End If
                    If f_ProcessusTraitement_Test_Lock() Then
                    End If
                    If f_ProcessusTraitement_Notifications() Then
                    End If
                    If f_ProcessusTraitement_Test_Modification() Then
                    End If

                    If f_ProcessusTraitement_Epurations() Then
                        'sauvegarde auto + epuration
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are reported only while the planning is still open; otherwise they are
            ' dropped.
            If _oPlanning IsNot Nothing AndAlso _oPlanning.Est_Ouvert Then _delAfficheMessageErreur.Invoke(ex.Message, "f_ExecuteProcessusTraitement", String.Empty)
        End Try

    End Sub
    ''' <summary>
    ''' Retourne un boolean pour indiquer qu'il a déclenché une action.
    ''' </summary>
    Private Function f_ProcessusTraitement_Test_Import() As Boolean
        Dim _blnNewFile As Boolean = False
        f_ProcessusTraitement_Test_Import = False
        ' Or rather than OrElse, so both access tests are always evaluated.
        If _oPlanning.ModeSaisie = eModeSaisie.Planification AndAlso _
            (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Utilisateur_Visu) Or _
            _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Utilisateur_Planning)) Then

            If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Automatique)) Then
                Dim _strDirectory As String = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Chemin))
                ' A blank path leaves the feature unconfigured and the method still returns True.
                If _strDirectory.Trim.Length > 0 Then
                    If Not System.IO.Directory.Exists(_strDirectory) Then
                        ' The planning flag limits the missing-folder error to one message until
                        ' that flag is cleared elsewhere.
                        If Not _oPlanning.ErreurDossierImport Then
                            _oPlanning.ErreurDossierImport = True
                            _delAfficheMessageErreur.Invoke(ID_MESSAGE_DIR_NOT_EXIST, _strDirectory, String.Empty)
                        End If
                        Return False
                    Else
                        ' Only files directly in the folder whose names match import_*.csv are
                        ' examined, not subfolders.
                        For Each file As String In System.IO.Directory.EnumerateFiles(_strDirectory, "import_*.csv")
                            Dim f As New System.IO.FileInfo(file)
                            ' Example: files written at 09:00 and 09:30 UTC with the watermark at
                            ' MinValue leave it at 09:30 and raise one set of events; later passes
                            ' stay silent until a file is written after 09:30.
                            If f.LastWriteTimeUtc > _dteImport Then
                                _dteImport = f.LastWriteTimeUtc

                                ' The guard raises the status, highlight, notification and form
                                ' events once per pass, while the watermark still advances over
                                ' the remaining files.
                                If Not _blnNewFile Then
                                    _blnNewFile = True
                                    _delStatut.Invoke(eTabEtat.Ajour)
                                    _delMiseEnEvidence.Invoke(eMiseEnEvidence.Import_Elements)
                                    _delNotification.Invoke(_oPlanning.Lock.Date_Serveur, ID_NOTIFICATION_NEW_IMPORT, String.Empty, String.Empty)
                                    _delAffiche.Invoke()
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Always returns False. Reports a lost lock in planning mode, then publishes who holds the
    ''' planning, based on the current lock type.
    ''' </summary>
    Private Function f_ProcessusTraitement_Test_Lock() As Boolean
        If _oPlanning.ModeSaisie = eModeSaisie.Planification AndAlso _oPlanning.Lock.Get_Lock Then
            ' Reached only when Get_Lock succeeded but this session no longer holds the lock; the
            ' notice repeats on every pass while that stays true.
            If Not _oPlanning.Lock.Lock_Obtenu Then
                If Not _blnSystemeSupendu Then
                    _delNotification.Invoke(_oPlanning.Lock.Date_Serveur, ID_NOTIFICATION_LOCK_LOST, String.Empty, String.Empty)
                    _delAffiche.Invoke()
                    _delStatut.Invoke(eTabEtat.AlerteModification)
                End If
            End If
        End If

        If _oPlanning.Lock.Get_Lock Then

            ' Lock types other than the three handled below raise no status.
            Select Case _oPlanning.Lock.Lock_Courant.Type_Lock
                Case DataLayer.eTypeLock.Libre
                    _delStatutPlanning.Invoke(ID_STATUS_DISPO, String.Empty, String.Empty)
                Case DataLayer.eTypeLock.Maintenance
                    _delStatutPlanning.Invoke(ID_STATUS_MAINT, String.Empty, String.Empty)
                Case DataLayer.eTypeLock.Utilisation
                    Dim oUser As claUser = _oPlanning.Collection_Utilisateur.Find(_oPlanning.Lock.Lock_Courant.Id_User)
                    If oUser IsNot Nothing Then
                        _delStatutPlanning.Invoke(ID_STATUS_MODIF_ACCESBY, oUser.Nom, oUser.Prenom)
                    Else
                        ' Fallback text when the lock owner id is not in the user collection.
                        _delStatutPlanning.Invoke(ID_STATUS_MODIF_ACCESBY, "Unknown", "User")
                    End If
            End Select
        End If

        Return False

    End Function

    Private Function f_ProcessusTraitement_Test_Modification() As Boolean
        ' Shared by both modes: in planning mode it is the time of the last reminder check, in
        ' consultation mode the last save date already announced.
        Static _dteDernierMessageNotification As Date = Date.MinValue
        Static _dteDernierTimerModification As Date = Date.MinValue
        Dim dteDernierContactServeur As Date
        ' Set once on the first call and never moved afterwards, so no save reminder can appear
        ' during the first hour after the first pass.
        If _dteDernierTimerModification = Date.MinValue Then _dteDernierTimerModification = Date.Now


        If _oPlanning.ModeSaisie = eModeSaisie.Planification Then

            dteDernierContactServeur = CDate(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.DateDernierContact))
            ' And rather than AndAlso, so both tests are evaluated. Example: first pass at 08:10,
            ' last server contact at 08:00, now 09:30 gives both spans above one hour, so a
            ' reminder is considered.
            If Now.Subtract(_dteDernierTimerModification).TotalHours > 1 And Now.Subtract(dteDernierContactServeur).TotalHours > 1 Then
                If Now.Subtract(_dteDernierMessageNotification).TotalMinutes > 6 Then
                    ' The throttle time is updated even when there are no changes, so with passes
                    ' about two minutes apart the check repeats roughly every six to eight
                    ' minutes.
                    _dteDernierMessageNotification = Now
                    If _oPlanning.HasChanges Then
                        _delAfficheToolTip.Invoke(ID_TOOLTIP_REMIND_SAVE)
                    End If
                End If
            End If
        ElseIf _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
            If _oPlanning.Lock.Test_Date_Modification Then
                ' True only for a save newer than the last one announced.
                If _dteDernierMessageNotification < _oPlanning.Lock.Date_Sauvegarde Then
                    If CBool(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preferences, eSousChapitreSysRegistreUtilisateur.Preferences_Plannings, eCleSysRegistreUtilisateur_Preferences.ActualisationAuto)) Then
                        ' The announced date is not recorded here, so with automatic refresh a
                        ' refresh request is raised on every pass while the newer save is
                        ' reported.
                        _delActualiser.Invoke(True)

                    Else
                        ' Recording the save date makes the manual-refresh notice appear once per
                        ' save.
                        _dteDernierMessageNotification = _oPlanning.Lock.Date_Sauvegarde
                        _delStatut.Invoke(eTabEtat.Ajour)
                        _delNotification.Invoke(_oPlanning.Lock.Date_Serveur, ID_NOTIFICATION_ACTUALISE_PLAN, String.Empty, String.Empty)
                        _delAffiche.Invoke()
                        _delMiseEnEvidence.Invoke(eMiseEnEvidence.Actualiser)
                    End If
                Else
                    If CBool(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preferences, eSousChapitreSysRegistreUtilisateur.Preferences_Plannings, eCleSysRegistreUtilisateur_Preferences.ActualisationAuto)) Then
                        ' With automatic refresh on, handlers receive False on every pass where no
                        ' newer save exists.
                        _delActualiser.Invoke(False)
                    End If
                End If
            Else
                If CBool(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preferences, eSousChapitreSysRegistreUtilisateur.Preferences_Plannings, eCleSysRegistreUtilisateur_Preferences.ActualisationAuto)) Then
                    _delActualiser.Invoke(False)
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Handles two timed jobs in planning mode: an hourly autosave with optional copy, and
    ''' otherwise a twelve-hourly purge. A due backup takes the whole pass, so the purge waits for a
    ''' later pass. Returns True only after a successful autosave.
    ''' </summary>
    Private Function f_ProcessusTraitement_Epurations() As Boolean
        Dim sender As claFichierDP
        Dim watch As Stopwatch
        Dim strReponse As String
        Dim strFullPath As String
        Dim strFileToDelete As String

        Dim str1Valeur As String
        Dim str2Valeur As String
        Dim int1Valeur As Integer

        Dim regEx As System.Text.RegularExpressions.Regex
        Dim dteDateFile As Date
        Dim oMatch As System.Text.RegularExpressions.Match

        ' Initialized on the first call, so the first autosave comes about an hour after the first
        ' pass; the purge time starts at MinValue and so runs on the first eligible pass that is
        ' not a backup pass.
        Static _dteBackup As Date = Now
        Static _dteAutoEpuration As Date = Date.MinValue


        If _oPlanning.ModeSaisie <> eModeSaisie.Planification Then
            Return False
        End If

        If _oPlanning.Statut <> eStatutPlanning.Aucun Then
            Return False
        End If


        If Now.Subtract(_dteBackup).TotalMinutes > 60 Then

            ' Updated before saving, so a failed save is retried only an hour later.
            _dteBackup = Now


            watch = New Stopwatch
            watch.Start()

            'creation du nom du fichier autosave
            strReponse = String.Empty
            _delAfficheMessage.Invoke(ID_MESSAGE_CREATE_COPY)
            strReponse = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Libelle))
            ' The file name is the planning label followed by its file path with the
            ' case-sensitive text "directplanning" replaced by a dot.
            strReponse &= _oPlanning.FileInfo.FilePath.Replace("directplanning", ".")
            ' One fixed autosave file per planning under the user's application data backup
            ' folder; each hour overwrites it.
            strReponse = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fabrikam Labs\DirectPlanning 2\backup\" & strReponse & ".autosave.dpl2"
            ' Le dossier de la sauvegarde automatique manque sur un profil neuf
            Directory.CreateDirectory(Path.GetDirectoryName(strReponse))
            sender = New claFichierDP(_oPlanning)
            ' Metadata written into the autosave, using the same labels and versions as an export.
            sender.Type_Fichier = CStr(eTypeFichier.Export)
            sender.Titre_Document = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Libelle))
            sender.Base_Origine = _oPlanning.FileInfo.DataBaseName
            sender.Machine_Origine = _oPlanning.FileInfo.HostName
            sender.Version_Base = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.VersionBase))
            sender.Version_Logicielle = Application.ProductVersion
            sender.Description = String.Empty
            sender.Date_Creation_Fichier = Now.ToString("dd/MM/yyyy HH:mm")
            'un fichier autosave a déjà été créé, il est écrasé
            ' Sauvegarde writes a temporary file and replaces the previous autosave only once it
            ' is written, so a failed save keeps it.
            If Not sender.Sauvegarde(strReponse) Then
                _delAfficheMessageErreur.Invoke(sender.Message_Erreur, "f_ProcessusTraitement_Epurations", "Sauvegarde")
                Return False
            End If
            'creation du fichier de sauvegarde autosave réussie
            _delAfficheMessage.Invoke(String.Empty)

            'TRAITEMENT 1 : ecriture du fichier dans le repertoire de sauvegarde
            If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Backup, eCleSysRegistre_Backup.Active)) Then

                _delAfficheMessage.Invoke(ID_MESSAGE_SAVE_COPY)

                str1Valeur = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Libelle))
                str2Valeur = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Backup, eCleSysRegistre_Backup.Chemin)) ' chemin pour les sauvegardes
                str1Valeur &= _oPlanning.FileInfo.FilePath.Replace("directplanning", ".")
                ' The copy name appends the server date as year.month.day-hour.minute.second, the
                ' form the purge regex below parses back.
                strFullPath = str2Valeur & "/" & str1Valeur & ".autosave." & _oPlanning.Lock.Date_Serveur.ToString("yyyy.MM.dd-HH.mm.ss") & ".dpl2"
                Try
                    ' File.Copy without overwrite throws when the target exists, so a copy with
                    ' the same name is removed first.
                    If File.Exists(strFullPath) Then
                        'un fichier autosave a déjà été créé dans ce répertoire
                        File.Delete(strFullPath)
                    End If
                    ' With a blank or missing backup folder the copy is skipped without any
                    ' message.
                    If (str2Valeur.Trim.Length > 0 AndAlso Directory.Exists(str2Valeur)) Then
                        File.Copy(strReponse, strFullPath)
                    End If
                Catch ex As Exception
                    ' A failed copy is reported with its target path but does not undo the
                    ' autosave, which still counts as a success.
                    _delAfficheMessageErreur.Invoke(ID_MESSAGE_SAVE_COPY_ERR, strFullPath, ex.Message)
                End Try
                _delAfficheMessage.Invoke(String.Empty)

            End If

            watch.Stop()

            ' The session memo records the time spent on the autosave and copy together, formatted
            ' as minutes:seconds.
            _oPlanning.Lock.Update_Memo_Session(_oBag.Local.GetText(My.Resources.ID_RES, "_#3273", "Création d'une archive 'autosave' réussie (Durée : %1)", watch.Elapsed.ToString("mm':'ss")))
            Return True


        ElseIf Now.Subtract(_dteAutoEpuration).TotalHours > 12 And _oPlanning.Statut = eStatutPlanning.Aucun Then

            ' Reached only on passes where no backup is due and at least twelve hours have passed
            ' since the last purge.
            _dteAutoEpuration = Now

            str2Valeur = String.Empty

            'TRAITEMENT 2 : epuration des sauvegardes
            If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Backup, eCleSysRegistre_Backup.Active)) AndAlso CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Backup, eCleSysRegistre_Backup.AutomatiqueActive)) Then


                ' Six numeric groups give year, month, day, hour, minute and second; Groups.Count
                ' includes the whole match, hence 7. The match is not anchored, so it is tested
                ' against the full path.
                regEx = New System.Text.RegularExpressions.Regex("[\w\s\.\-]*\.([\d]*)\.([\d]*)\.([\d]*)-([\d]*)\.([\d]*)\.([\d]*).dpl2")
                _delAfficheMessage.Invoke(ID_MESSAGE_EPURATION_SAVE_COPY)

                str1Valeur = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Backup, eCleSysRegistre_Backup.Chemin)) 'repertoire où  on cherche les sauvegardes
                ' Retention period in days, compared against the date parsed from each name.
                int1Valeur = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Backup, eCleSysRegistre_Backup.Dureevie))

                If Directory.Exists(str1Valeur) Then
                    ' Files whose names do not match the pattern are left untouched.
                    For Each strFileToDelete In Directory.GetFiles(str1Valeur)
                        oMatch = regEx.Match(strFileToDelete)
                        If oMatch.Success AndAlso oMatch.Groups.Count = 7 Then
                            dteDateFile = New Date(Convert.ToInt32(oMatch.Groups(1).Value), Convert.ToInt32(oMatch.Groups(2).Value), Convert.ToInt32(oMatch.Groups(3).Value), Convert.ToInt32(oMatch.Groups(4).Value), Convert.ToInt32(oMatch.Groups(5).Value), Convert.ToInt32(oMatch.Groups(6).Value))
                            ' Example: with a retention of 30, a copy stamped 30.5 days ago is
                            ' deleted and one stamped 29 days ago is kept.
                            If Now.Subtract(dteDateFile).TotalDays > int1Valeur Then
                                'suppression de la sauvegarde trop ancienne
                                File.Delete(strFileToDelete)
                                _oPlanning.Lock.Update_Memo_Session(_oBag.Local.GetText(My.Resources.ID_RES, "_#3274", "Epuration automatique de la sauvegarde : " & strFileToDelete))
                            End If
                        End If
                    Next
                Else
                    ' %1 is replaced by the folder path; when the folder exists this stays empty
                    ' and the call below just clears the message.
                    str2Valeur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1156", "Le répertoire %1 n'existe pas.", str1Valeur)
                End If
                _delAfficheMessage.Invoke(str2Valeur)
            End If

            'TRAITEMENT 3 : epuration des imports csv
            If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Automatique)) AndAlso CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.AutomatiqueActive)) Then


                ' Import history folders are named year.month.day-hour.minute; five groups plus
                ' the whole match give 6, and seconds are taken as 0.
                regEx = New System.Text.RegularExpressions.Regex("([\d]*)\.([\d]*)\.([\d]*)-([\d]*)\.([\d]*)")
                str2Valeur = String.Empty
                _delAfficheMessage.Invoke(ID_MESSAGE_EPURATION_IMPORTS)
                str1Valeur = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Chemin))
                int1Valeur = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Dureevie))
                ' History is kept in the histo subfolder of the import folder.
                If Directory.Exists(str1Valeur & "\histo") Then
                    For Each strFullPath In Directory.GetDirectories(str1Valeur & "\histo")
                        oMatch = regEx.Match(Path.GetFileName(strFullPath))
                        If oMatch.Success AndAlso oMatch.Groups.Count = 6 Then
                            dteDateFile = New Date(Convert.ToInt32(oMatch.Groups(1).Value), Convert.ToInt32(oMatch.Groups(2).Value), Convert.ToInt32(oMatch.Groups(3).Value), Convert.ToInt32(oMatch.Groups(4).Value), Convert.ToInt32(oMatch.Groups(5).Value), 0)
                            If Now.Subtract(dteDateFile).TotalDays > int1Valeur Then
                                'suppression de la sauvegarde trop ancienne
                                Directory.Delete(strFullPath, True)
                                _oPlanning.Lock.Update_Memo_Session(_oBag.Local.GetText(My.Resources.ID_RES, "_#3275", "Epuration automatique du dossier : " & strFullPath))
                            End If

                        End If
                    Next
                Else
                    str2Valeur = _oBag.Local.GetText(My.Resources.ID_RES, "_#1156", "Le répertoire %1 n'existe pas.", str1Valeur & "\histo")
                End If
                _delAfficheMessage.Invoke(str2Valeur)
            End If


        End If

        ' False for a purge pass and for passes where nothing was due.
        Return False

    End Function


    ''' <summary>
    ''' Users whose access level is 1 or 2 skip this check. Returns True when at least one
    ''' notification was raised, and then shows the form once.
    ''' </summary>
    Private Function f_ProcessusTraitement_Notifications() As Boolean
        Dim _blnNotifie As Boolean = False

        If _oPlanning.Utilisateur_Courant.Niveau_Acces = 2 OrElse _oPlanning.Utilisateur_Courant.Niveau_Acces = 1 Then
            Return _blnNotifie
        End If
        Dim oUser As claUser
        If _oPlanning.Lock.Get_Liste_Notifications Then
            ' Notifications whose user id is not in the user collection are skipped.
            For Each Notification As claLigneNotification In _oPlanning.Lock.Notifications

                oUser = _oPlanning.Collection_Utilisateur.Find(Notification.Id_User)
                If oUser Is Nothing Then
                    Continue For
                End If

                Select Case Notification.Type_Notification
                    Case claLigneNotification.TypeNotification_Access
                        If _oPlanning.ModeSaisie = eModeSaisie.Planification Then
                            ' Access attempts are shown only in planning mode and carry the
                            ' notification's own date, not the server date.
                            _delNotification.Invoke(Notification.Date_Notification, ID_NOTIFICATION_TRY_ACCESS, oUser.Nom, oUser.Prenom)
                            _delStatut.Invoke(eTabEtat.EnAttente)
                            _blnNotifie = True
                        End If
                    Case claLigneNotification.TypeNotification_Deconnexion
                        ' A disconnection is announced with the available-status text and the
                        ' server date.
                        _delNotification.Invoke(_oPlanning.Lock.Date_Serveur, ID_STATUS_DISPO, String.Empty, String.Empty)
                        _delStatut.Invoke(eTabEtat.AlerteModification)
                        _blnNotifie = True
                End Select

            Next

        End If

        If _blnNotifie Then
            ' The form is shown once after all notifications, not once per notification.
            _delAffiche.Invoke()
        End If
        Return _blnNotifie

    End Function
#Region "IDisposable Support"
    Private disposedValue As Boolean ' Pour détecter les appels redondants

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing branch frees nothing; only the flag is set.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Ce code a été ajouté par Visual Basic pour permettre l'implémentation correcte du modèle Supprimable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ne modifiez pas ce code. Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
        _oBag = Nothing
        ' Clearing the planning reference makes a running loop return False at its next null
        ' check, since Dispose neither cancels the token nor sets the stop flag.
        _oPlanning = Nothing
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
