' Validates typed text as an email address before storing it, and warns with a shared message when
' the text is rejected. The one-argument overload passes its text to the two-argument check.
Imports System.Text.RegularExpressions

Public Class VSEmailTextBox : Inherits VSTextBox

    ''' <summary>
    ''' Shared by every instance, so setting Msg_IncorrectEmail changes the warning for all boxes at
    ''' once.
    ''' </summary>
    Private Shared _Msg_IncorrectEmail As String = "Adresse email incorrecte."
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shared Property Msg_IncorrectEmail() As String
        Get
            Return _Msg_IncorrectEmail
        End Get
        Set(value As String)
            _Msg_IncorrectEmail = value
        End Set
    End Property

    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String) As Boolean
        Return Me.f_Valider_Saisie(p_Text, Nothing)
    End Function

    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        Dim w_Regex As New Regex("^[a-z0-9_.-]+@[a-z0-9.-]{2,}\.[a-z]{2,}$", RegexOptions.IgnoreCase)
        If p_Text.Trim.Length > 0 AndAlso Not w_Regex.IsMatch(p_Text) Then
            Me.TextBox1.Select(0, Me.TextBox1.Text.Length)
            MsgBox(_Msg_IncorrectEmail, MsgBoxStyle.Exclamation, Me.LabelText)
            Return False
        End If

        ' Unchanged text returns True early, leaving p_Value as it was passed in.
        If Me.BoxText = p_Text Then Return True
        Me.BoxText = p_Text
        Me.TextBox1.Text = Me.BoxText

        p_Value = p_Text
        Return True
    End Function

End Class
