Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class claCollectionBasesSQLSERVER

#Region "Proxys"
    ''' <summary>Message of an exception.</summary>
    Friend Shared Function f_Message_Erreur(ByVal p_oException As Exception, ByVal i As Integer, ByVal c As Char) As String
        ' Only the top-level Message is returned; the text of any InnerException is left out.
        Return p_oException.Message
    End Function

    ''' <summary>Not of a value (Operators.NotObject).</summary>
    Friend Shared Function f_Non(ByVal p_oValeur As Object, ByVal i As Integer, ByVal j As Integer) As Object
        ' Late-bound Not: a Boolean is negated logically and an integral value bitwise, so an
        ' Integer 5 gives -6.
        Return Operators.NotObject(p_oValeur)
    End Function
#End Region

End Class
