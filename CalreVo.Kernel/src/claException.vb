Namespace CalreVo.Kernel

    ''' <summary>
    ''' Erreur de l'application : un message, le lieu où elle est levée et, le cas échéant,
    ''' l'exception d'origine qu'elle enveloppe.
    ''' </summary>
    Public Class claException
        Inherits Exception

#Region " Constructeurs "

        Public Sub New(ByVal p_strMessage As String)
            MyBase.New(p_strMessage)
        End Sub

        ''' <summary>
        ''' p_strLieu : méthode ou module où l'erreur est levée.
        ''' </summary>
        Public Sub New(ByVal p_strMessage As String, ByVal p_strLieu As String)
            MyBase.New(p_strMessage)
            Me.Source = p_strLieu
        End Sub

        ''' <summary>
        ''' Enveloppe p_oException ; un message vide reprend celui de l'exception d'origine.
        ''' </summary>
        Public Sub New(ByVal p_oException As Exception, ByVal p_strMessage As String)
            MyBase.New(If(String.IsNullOrEmpty(p_strMessage) AndAlso p_oException IsNot Nothing, p_oException.Message, p_strMessage), p_oException)
        End Sub

#End Region

    End Class

End Namespace
