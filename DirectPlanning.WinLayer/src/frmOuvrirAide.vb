Imports System.IO
Imports CalreVo.Kernel

''' <summary>
''' Documentation du programme : la liste des documents du dossier doc\&lt;langue&gt; (puis doc\fr)
''' du programme ; Ouvrir (ou un double clic) ouvre le document choisi dans son application.
''' </summary>
Public Class frmOuvrirAide
    Inherits Form

#Region "Déclarations"
    ''' <summary>
    ''' Shared services object; its Local property supplies both the localized texts and the user's
    ''' language used to pick the document folder.
    ''' </summary>
    Private _oBag As claBag

    Private lbl_Titre As Label
    Private WithEvents lst_Documents As ListBox
    Private pan_Bas As Panel
    Private WithEvents btn_Ouvrir As Button
    Private WithEvents btn_Fermer As Button

    ' Dossier des documents sous le dossier du programme, et langue des documents par défaut
    Private Const cst_DOSSIER_DOC As String = "doc"
    Private Const cst_LANGUE_DEFAUT As String = "fr"
#End Region

#Region "Constructeur"
    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New()
        ' _oBag is set before the two calls below because both read _oBag.Local, and
        ' InitializeComponent runs first so the controls they fill already exist.
        _oBag = p_oBag
        InitializeComponent()
        Formulaire_Localiser()
        Formulaire_Charger_Documents()
    End Sub

    Private Sub InitializeComponent()
        Me.lbl_Titre = New Label
        Me.lst_Documents = New ListBox
        Me.pan_Bas = New Panel
        Me.btn_Ouvrir = New Button
        Me.btn_Fermer = New Button
        Me.pan_Bas.SuspendLayout()
        Me.SuspendLayout()
        Me.lbl_Titre.Dock = DockStyle.Top
        Me.lbl_Titre.Height = 28
        Me.lbl_Titre.Padding = New Padding(6)
        Me.lbl_Titre.Name = "lbl_Titre"
        Me.lst_Documents.Dock = DockStyle.Fill
        Me.lst_Documents.IntegralHeight = False
        Me.lst_Documents.Name = "lst_Documents"
        Me.pan_Bas.Controls.Add(Me.btn_Ouvrir)
        Me.pan_Bas.Controls.Add(Me.btn_Fermer)
        Me.pan_Bas.Dock = DockStyle.Bottom
        Me.pan_Bas.Height = 36
        Me.pan_Bas.Name = "pan_Bas"
        Me.btn_Ouvrir.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btn_Ouvrir.Location = New Point(186, 7)
        Me.btn_Ouvrir.Size = New Size(100, 23)
        Me.btn_Ouvrir.Name = "btn_Ouvrir"
        Me.btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btn_Fermer.DialogResult = DialogResult.Cancel
        Me.btn_Fermer.Location = New Point(292, 7)
        Me.btn_Fermer.Size = New Size(100, 23)
        Me.btn_Fermer.Name = "btn_Fermer"
        Me.AcceptButton = Me.btn_Ouvrir
        Me.CancelButton = Me.btn_Fermer
        Me.ClientSize = New Size(400, 260)
        Me.Controls.Add(Me.lst_Documents)
        Me.Controls.Add(Me.lbl_Titre)
        Me.Controls.Add(Me.pan_Bas)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOuvrirAide"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.pan_Bas.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
#End Region

#Region "Méthodes"
    Private Sub Formulaire_Localiser()
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Documentation")
        btn_Ouvrir.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2064", "Ouvrir")
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
    End Sub

    ''' <summary>
    ''' Documents de la langue de l'utilisateur, ou à défaut ceux de la langue par défaut.
    ''' </summary>
    Private Sub Formulaire_Charger_Documents()
        Dim l_strDossier As String = f_Dossier_Documents()

        lst_Documents.Items.Clear()
        If l_strDossier.Length > 0 Then
            For Each l_strFichier As String In Directory.GetFiles(l_strDossier)
                ' Each entry shows the file name without its extension and keeps the full path as
                ' its value, which Action_Ouvrir_Document later opens. For example,
                ' doc\fr\Guide.pdf is listed as Guide.
                lst_Documents.Items.Add(New cboItem(Path.GetFileNameWithoutExtension(l_strFichier), l_strFichier))
            Next
        End If
        If lst_Documents.Items.Count > 0 Then
            lst_Documents.SelectedIndex = 0
            lbl_Titre.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Choisissez le document à ouvrir :")
        Else
            lbl_Titre.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "Aucune documentation n'est installée.")
        End If
        btn_Ouvrir.Enabled = lst_Documents.Items.Count > 0
    End Sub

    ' Dossier des documents de la langue de l'utilisateur, ou de la langue par défaut ; "" si aucun
    Private Function f_Dossier_Documents() As String
        ' The user's language is tried first, then the default one. A folder that exists but holds
        ' no files is skipped, so an empty language folder falls back to doc\fr.
        For Each l_strLangue As String In New String() {_oBag.Local.Language, cst_LANGUE_DEFAUT}
            Dim l_strDossier As String = Path.Combine(Path.Combine(Application.StartupPath, cst_DOSSIER_DOC), l_strLangue)
            If Directory.Exists(l_strDossier) AndAlso Directory.GetFiles(l_strDossier).Length > 0 Then Return l_strDossier
        Next
        ' An empty result means neither folder has files, and the caller then lists nothing and
        ' disables Ouvrir.
        Return String.Empty
    End Function

    ' Ouvre le document choisi dans l'application associée
    Private Sub Action_Ouvrir_Document()
        ' TryCast yields Nothing when no entry is selected, and the method then returns without
        ' doing anything.
        Dim l_oDocument As cboItem = TryCast(lst_Documents.SelectedItem, cboItem)
        If l_oDocument Is Nothing Then Exit Sub
        Try
            ' The path is opened with the program associated with its file type. If that fails,
            ' the dialog stays open and shows the exception message.
            Process.Start(CStr(l_oDocument.Valeur))
            ' OK lets a caller using ShowDialog tell an opened document apart from Fermer, which
            ' returns Cancel.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btn_Ouvrir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Ouvrir.Click
        Action_Ouvrir_Document()
    End Sub

    Private Sub lst_Documents_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lst_Documents.DoubleClick
        Action_Ouvrir_Document()
    End Sub
#End Region

End Class
