''' <summary>
''' Zone de texte enrichi dont les liens (adresses, fichiers "file:///...") s'ouvrent d'un clic
''' avec le programme associé.
''' </summary>
Public Class VSRichTextBox
    Inherits System.Windows.Forms.RichTextBox

    Public Sub New()
        MyBase.New()
        Me.DetectUrls = True
    End Sub

    ''' <summary>
    ''' Ouvre le lien cliqué ; un lien qui ne s'ouvre pas est signalé.
    ''' </summary>
    Protected Overrides Sub OnLinkClicked(ByVal e As LinkClickedEventArgs)
        MyBase.OnLinkClicked(e)
        Try
            Process.Start(e.LinkText)
        Catch ex As System.ComponentModel.Win32Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, e.LinkText)
        Catch ex As IO.FileNotFoundException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, e.LinkText)
        End Try
    End Sub

End Class
