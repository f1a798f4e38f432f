''' <summary>
''' Shows text in a RichTextBox inside a window that stays above others and does not take focus when
''' shown. Contenu reads the box directly. Its setter writes directly on the UI thread, but from
''' another thread it queues SetRichText through BeginInvoke, so the text changes later and a read
''' right after may still return the old one. ShowWithoutActivation and the WS_EX_TOPMOST flag added
''' in CreateParams give this form both traits from creation. ShowInactiveTopmost gives them to any
''' form at run time: it shows the form without activating it, then raises it to the topmost band
''' and keeps its position and size.
''' </summary>
Public Class frmProcessus
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean
    Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As System.IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Const SW_SHOWNOACTIVATE As Integer = 4
    Private Const HWND_TOPMOST As Integer = -1
    Private Const SWP_NOACTIVATE As UInteger = &H10UI
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOSIZE As Integer = &H1

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub
    Public Delegate Sub SetText(ByVal p_Texte As String)
    Private Sub SetRichText(ByVal p_Texte As String)
        Try
            Me.RichTextBox1.Text = p_Texte
        Catch ex As Exception

        End Try

    End Sub
    Public Property Contenu() As String
        Get
            Return Me.RichTextBox1.Text
        End Get
        Set(ByVal p_strValue As String)
            If Me.InvokeRequired Then
                Dim d As New SetText(AddressOf SetRichText)
                Me.BeginInvoke(d, p_strValue)
            Else
                Me.RichTextBox1.Text = p_strValue
            End If
        End Set
    End Property

    Public Shared Sub ShowInactiveTopmost(ByVal frm As Form)
        ShowWindow(frm.Handle, SW_SHOWNOACTIVATE)
        SetWindowPos(frm.Handle.ToInt32(), HWND_TOPMOST, frm.Left, frm.Top, frm.Width, frm.Height, SWP_NOACTIVATE Or SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim param As CreateParams = MyBase.CreateParams
            param.ExStyle = param.ExStyle Or &H8 '/* * WS_EX_TOPMOST */     
            Return param
        End Get
    End Property

End Class
