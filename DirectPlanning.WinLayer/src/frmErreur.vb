' Shows an error dialog in one of two modes and can send an error report by email. The caller
' builds it with a claBag whose Local object supplies every translated text. It then sets the
' public properties and calls one of the two Formulaire_Configurer overloads. The message overload
' sizes the window to its text and picks the buttons; the exception overload stores the exception
' for the Details and report paths. The buttons turn the chosen MessageBoxButtons set into a
' DialogResult, and the report is sent by SMTP or by MAPI depending on the SMTP server name.
Imports System.Data.SqlClient
Imports CalreVo.Kernel
Imports System.IO
Imports CalreVo.DirectPlanning.AppData
Imports System.Collections.Generic

Public Class frmErreur

#Region " Déclarations "

    '4.1 Email

    'Propriétés

    Public Property AppName() As String = ""
    Public Property Version() As String = ""

    'Serveur SMTP
    Public Property SmtpServer() As String = "" 'nom du serveur smtp
    ''' <summary>
    ''' Read only by the SMTP path and copied as is to the mail service.
    ''' </summary>
    Public Property SmtpPort() As Integer = Nothing 'Port smtp

    'Administrateur
    Public Property AdminName() As String = "" 'Prénom + Nom de l'administrateur du site
    Public Property AdminEmail() As String = "" 'Email de l'administrateur

    'Utilisateur
    Public Property UserName() As String = "" 'Prénom + Nom de l'utilisateur connecté
    Public Property UserEmail() As String = ""
    Public Property Organisation() As String = "" 'Organisation à laquelle appartient l'utilisateur

    ''' <summary>
    ''' Used only as the MAPI "To" recipient; the SMTP path sets its own fixed sender and recipient.
    ''' </summary>
    Public Property SupportEmail() As String = String.Empty 'Email de support

    'Objet localisation
    Private _Local As CalreVo.Kernel.ClaLocalisation
    ''' <summary>
    ''' Nothing after the message overload and set by the exception overload; passed to frmInfos and
    ''' to both report builders.
    ''' </summary>
    Private _Exception As Exception 'Exception
    ''' <summary>
    ''' Button set chosen by the message overload; the exception overload leaves it unchanged, so a
    ''' fresh form keeps the enum default, MessageBoxButtons.OK.
    ''' </summary>
    Private _Buttons As MessageBoxButtons

    ''' <summary>
    ''' Extra files queued by AddFile; only f_EnvoiMailMapi reads them, attaching each after the
    ''' generated text file.
    ''' </summary>
    Private _strFichiersJoints As New List(Of String)

    Private _oBag As claBag

#End Region

#Region " Constructeur "

    ''' <summary>
    ''' The bag is stored before Formulaire_Initialiser runs because localization reads _oBag.Local.
    ''' InitializeComponent must come before it so the controls it writes to exist.
    ''' </summary>
    Public Sub New(ByRef p_Bag As claBag)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        'InitializeComponent doit être ajouté après l'appel d'initialisation
        Me._oBag = p_Bag
        Me.InitializeComponent()

        'Initialisation du formulaire
        Call Me.Formulaire_Initialiser()

    End Sub

#End Region

#Region " Méthodes "

#Region " Formulaire "

    ''' <summary>
    ''' Initialisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Initialiser()

        'Localisation
        Call Me.Formulaire_Localiser()

        'Visibilité des boutons
        btn_OK.Visible = False

        ' Abort is the one button visible by default, so it gets the initial focus.
        btn_Abort.Focus()

    End Sub

    ''' <summary>
    ''' Localisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()
        ' Each GetText call takes a resource key and a French fallback text; Formulaire_Configurer
        ' may later overwrite the button texts set here.
        Me.box_Message.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3292", "Message")
        Me.box_Declaration.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3293", "Rapport d'erreur")
        Me.btn_OK.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3294", "Continuer")
        Me.btn_Abort.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1590", "Quitter")
        Me.btn_Details.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1127", "Détails…")
        Me.btn_Envoyer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3300", "Envoi du rapport d'erreur") & "…"
    End Sub

#End Region

    ''' <summary>
    ''' Message box mode: clears any stored exception, shows the icon and buttons, then sizes the
    ''' window to the text and hides the report and Details controls.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_strMessage As String, ByVal p_strTitre As String, Optional ByVal p_icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal p_Buttons As MessageBoxButtons = MessageBoxButtons.OK)

        Me._Exception = Nothing
        Me._Buttons = p_Buttons

        Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3295", "Erreur logicielle %1", Me._AppName)
        Me.lbl_Message.Text = p_strMessage

        ' A blank or whitespace title keeps the localized default built with the application name
        ' as argument.
        If p_strTitre.Trim.Length <> 0 Then
            Me.Text = p_strTitre
        End If

        Select Case p_icon
            Case Is = MessageBoxIcon.Error
                Me.PictureBox1.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Error.Handle)
            Case Is = MessageBoxIcon.Warning
                Me.PictureBox1.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Exclamation.Handle)
            Case Is = MessageBoxIcon.Information
                Me.PictureBox1.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Asterisk.Handle)
            Case Is = MessageBoxIcon.Question
                Me.PictureBox1.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Question.Handle)
            Case Else
                'Aucune icone
        End Select

        ' With OK alone, the Abort button acts as the single OK button and btn_OK stays hidden.
        ' Other sets show both buttons; only OKCancel and YesNo get new texts, so RetryCancel
        ' keeps "Continuer" and "Quitter".
        If p_Buttons = MessageBoxButtons.OK Then
            Me.btn_Abort.Text = "OK"
        Else
            Select Case p_Buttons
                Case Is = MessageBoxButtons.OKCancel
                    Me.btn_OK.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK")
                    Me.btn_Abort.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
                Case Is = MessageBoxButtons.YesNo
                    Me.btn_OK.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1660", "Oui")
                    Me.btn_Abort.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1659", "Non")
            End Select
            Me.btn_OK.Visible = True
            Me.btn_Abort.Visible = True
        End If

        'Dimension automatique de l'espace utilisé par chacun des labels de la fenêtre
        Dim size_msg As System.Drawing.Size
        ' Measured against the current window size without clipping, so the layout below follows
        ' the real text extent.
        size_msg = TextRenderer.MeasureText(p_strMessage, Me.Font, Me.Size, TextFormatFlags.NoClipping)

        'Ajustement de la fenêtre en fonction de la zone nécessaire
        Me.box_Message.Height = size_msg.Height + 50
        Me.box_Message.Width = size_msg.Width + 20
        
        Me.lbl_Message.Height = size_msg.Height + 20
        Me.lbl_Message.Width = size_msg.Width + 20

        ' Example: a message measuring 300 by 40 gives a 320 by 90 group box and a 320 by 60
        ' label. The window is then 170 high and PictureBox1.Width + 380 wide.
        Me.Height = box_Message.Height + 80
        Me.Width = Me.PictureBox1.Width + 80 + size_msg.Width

        Me.box_Declaration.Visible = False
        Me.btn_Details.Visible = False

        ' Buttons are anchored from the right and bottom edges. With a width of 500 and 75-pixel
        ' buttons, Abort sits at Left 395 and OK at 395 - 15 - 75 = 305.
        Me.btn_Abort.Left = Me.Width - 30 - btn_Abort.Width
        Me.btn_OK.Left = Me.btn_Abort.Left - 15 - btn_OK.Width

        Me.btn_Abort.Top = Me.Height - 40 - btn_Abort.Height
        Me.btn_OK.Top = Me.Height - 40 - btn_OK.Height

    End Sub

    ''' <summary>
    ''' Error report mode: shows the exception message unless a non-blank description is given, and
    ''' adds the report invitation text. Window size and buttons are left as the designer set them.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Exception As Exception, Optional ByVal p_strDescription As String = "")

        Me._Exception = p_Exception

        Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3295", "Erreur logicielle %1", Me._AppName)
        If p_strDescription.Trim.Length = 0 Then
            Me.lbl_Message.Text = Me._Exception.Message
        Else
            Me.lbl_Message.Text = p_strDescription
        End If
        Me.lbl_Declaration.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3296", "Vous pouvez nous envoyer un rapport d'erreur par email afin de nous permettre d'améliorer la qualité du produit.", Me._AppName) & ControlChars.CrLf & ControlChars.CrLf
        lbl_Declaration.Text &= _oBag.Local.GetText(My.Resources.ID_RES, "_#3297", "Vous devez disposer d'une connexion Internet active et votre administrateur doit avoir au préalable configuré un serveur smtp valide.")

    End Sub

    ''' <summary>
    ''' Paths are not checked here; they are handed to the MAPI attachment list when the report is
    ''' sent.
    ''' </summary>
    Public Sub AddFile(ByVal p_strPath As String)
        _strFichiersJoints.Add(p_strPath)
    End Sub

#Region " Boutons "

    ''' <summary>
    ''' Maps the left button to the positive result of the chosen set; an unlisted set falls back to
    ''' OK.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Select Case Me._Buttons
            Case Is = MessageBoxButtons.OK
                Me.DialogResult = DialogResult.OK
            Case Is = MessageBoxButtons.OKCancel
                Me.DialogResult = DialogResult.OK
            Case Is = MessageBoxButtons.YesNo
                Me.DialogResult = DialogResult.Yes
            Case Is = MessageBoxButtons.RetryCancel
                Me.DialogResult = DialogResult.Retry
            Case Else
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub

    ''' <summary>
    ''' Maps the right button to the negative result. With OK alone it still returns OK, since that
    ''' button is the only one shown.
    ''' </summary>
    Private Sub btn_Abort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Abort.Click
        Select Case Me._Buttons
            Case Is = MessageBoxButtons.OK
                Me.DialogResult = DialogResult.OK
            Case Is = MessageBoxButtons.OKCancel
                Me.DialogResult = DialogResult.Cancel
            Case Is = MessageBoxButtons.YesNo
                Me.DialogResult = DialogResult.No
            Case Is = MessageBoxButtons.RetryCancel
                Me.DialogResult = DialogResult.Cancel
            Case Else
                Me.DialogResult = DialogResult.Abort
        End Select
    End Sub

#End Region

#Region " Clavier "

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it, so Escape ends the dialog with Abort
    ''' whatever the button set.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'Escape
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub

#End Region

#Region " Détails "

    Private Sub btn_Details_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Details.Click
        Dim l_frmInfos As New frmInfos
        l_frmInfos.Formulaire_Configurer(Me._AppName, Me._Exception)
        ' The details form is shown modally and disposed afterwards, because ShowDialog does not
        ' dispose the form when it closes.
        l_frmInfos.ShowDialog()
        l_frmInfos.Dispose()
    End Sub

#End Region

#Region " Envoyer rapport "

    Private Sub btn_Envoyer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Envoyer.Click

        '4.4 Choix technique si serveur smtp communiqué
        '-> smtp
        'Sinon
        '-> MAPI
        If _SmtpServer.Trim().Length > 4 Then
            ' Trimmed length decides the transport: a name of five characters or more uses SMTP,
            ' while an empty name or one of four characters such as "abcd" falls back to MAPI.
            f_EnvoiMailSmtp()
        Else
            f_EnvoiMailMapi()
        End If

    End Sub

    ''' <summary>
    ''' Email par MAPI
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_EnvoiMailMapi()
        Dim l_claMailMAPI As New claMailMAPI
        Dim l_strSubject As String = String.Empty
        Dim l_strText As String = String.Empty
        Dim l_claEnvInfos As New claEnvInfos

        ' Builds the error text from the application name and stored exception before anything
        ' else. That text is used both in the attachment and as the fallback body.
        l_claEnvInfos.Construire_Infos_Erreur(Me._AppName, Me._Exception)

        Try

            'Ajout du fichier texte joint
            Dim sFile, sFilename As String
            ' The error text goes into a temporary file named after the application; any older
            ' copy is deleted first so only this report is attached.
            sFile = System.IO.Path.GetTempPath()
            sFilename = sFile & "\" & _AppName & ".error.email.txt"
            If File.Exists(sFilename) Then
                File.Delete(sFilename)
            End If
            Dim swFromFile As TextWriter = File.CreateText(sFilename)
            swFromFile.Write(l_claEnvInfos.InfosText)
            swFromFile.Close()
            swFromFile = Nothing
            l_claMailMAPI.AddAttachment(sFilename)

            For Each l_strFichier As String In _strFichiersJoints
                l_claMailMAPI.AddAttachment(l_strFichier)
            Next

            'Corps du message
            l_strText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3298", "Madame, Monsieur,%/Expliquez-nous comment reproduire cette erreur :")

        Catch l_exp As Exception
            ' If writing the file or adding any attachment throws, the whole error text becomes
            ' the body instead of the prompt. Attachments already added stay, and recipients and
            ' sending still go ahead.
            l_strText = l_claEnvInfos.InfosText
        End Try

        'Adresses des destinataires
        l_claMailMAPI.AddRecipientTo(Me.SupportEmail)
        ' The support address and the user go in To, the administrator in CC; empty values are
        ' passed as they are.
        l_claMailMAPI.AddRecipientTo(Me._UserEmail)
        l_claMailMAPI.AddRecipientCC(Me._AdminEmail)

        'Sujet, message...
        l_strSubject = "Anomalie " & _AppName & " " & _Version
        If Not _Organisation.Length = 0 Then
            l_strSubject &= " [" & _Organisation & "]"
        End If
        l_strSubject &= " " & _UserName
        ' Subject example: "Anomalie App 1.0 [Org] Jean Dupont sur [PC01] le ..." followed by the
        ' formatted date and time; the brackets with the organisation appear only when it is
        ' non-empty.
        l_strSubject &= " sur [" & Environment.MachineName & "] le " & Now.ToString("dd/MM/yyy à HH:mm")

        'Envoi du mail
        l_claMailMAPI.SendMailPopup(l_strSubject, l_strText)

    End Sub

    ''' <summary>
    ''' Email par SMTP
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_EnvoiMailSmtp()

        Dim l_oMail As New claMailService
        Dim l_strMsgRes As String
        Dim l_email As New claEnvInfos

        ' The SMTP path uses the error text as the message body and attaches no files.
        l_email.Construire_Infos_Erreur(Me._AppName, Me._Exception)

        Dim l_strTitre As String

        With l_oMail

            .SmtpServer = Me._SmtpServer
            .SmtpPort = Me._SmtpPort

            .From = "support.planning@softvendor.example"
            .To = "support.planning@softvendor.example"
            .Cc = Me._AdminEmail
            ' CC starts with the administrator, and the user is appended with a ";" only when one
            ' exists. "a@x" and "u@y" give "a@x;u@y"; an empty administrator gives just "u@y".
            If Me._UserEmail.Length > 0 Then
                If .Cc.Length > 0 Then
                    .Cc &= ";"
                End If
                .Cc &= Me._UserEmail
            End If
            .Bcc = ""

            .Subject = "Anomalie " & _AppName & " " & _Version
            If Not _Organisation.Length = 0 Then
                .Subject &= " [" & _Organisation & "]"
            End If
            .Subject &= " " & _UserName
            .Subject &= " sur [" & Environment.MachineName & "] le " & Now.ToString("dd/MM/yyy à HH:mm")

            .Body = l_email.InfosText

            ' Sending happens only when ShowMailPreview_Error returns True; otherwise nothing else
            ' runs.
            If .ShowMailPreview_Error() Then
                Cursor.Current = Cursors.WaitCursor

                ' The wait cursor is reset in each branch before any message box, so it never
                ' stays on during a dialog. A failure without the transport flag restores the
                ' cursor and shows no message.
                If .Send Then
                    l_strMsgRes = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3299", "Un email a été envoyé avec succès.")
                    l_strTitre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3300", "Envoi du rapport d'erreur")
                    Cursor.Current = Cursors.Default
                    MsgBox(l_strMsgRes, MsgBoxStyle.Information, l_strTitre)

                ElseIf .Flag_erreur_transport Then
                    l_strMsgRes = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3301", "La connexion avec le serveur de messagerie a échoué.") & ControlChars.CrLf
                    l_strMsgRes &= Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3302", "L'email n'a pas pu être envoyé.")
                    l_strTitre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3300", "Envoi du rapport d'erreur")
                    Cursor.Current = Cursors.Default
                    MsgBox(l_strMsgRes, MsgBoxStyle.Critical, l_strTitre)
                Else
                    Cursor.Current = Cursors.Default
                End If
            End If

        End With

    End Sub

#End Region

#End Region

End Class
