' Helpers of claOraCommand and claOraReader: names and texts as the Oracle command takes them.

Friend NotInheritable Class stSQL

    ''' <summary>
    ''' Name of a parameter or column as the command keeps it: trimmed and in lower case, the form
    ''' under which AddParameter stores its value, so that the execute loop finds the parameter.
    ''' </summary>
    Friend Shared Function cFix(ByVal p_strNom As String) As String
        Return Trim(p_strNom).ToLower()
    End Function

End Class

Friend NotInheritable Class str

    ''' <summary>Longest text a command or a name takes. Its value is not in the sources: reaching it throws.</summary>
    Friend Shared ReadOnly Property Len_Field() As Integer
        Get
            Throw New claTexteMasqueException("str.Len_Field")
        End Get
    End Property

    ''' <summary>A text cut to Len_Field characters.</summary>
    Friend Shared Function Left(ByVal p_strTexte As String) As String
        Return Strings.Left(p_strTexte, Len_Field)
    End Function

    ''' <summary>Control characters (line breaks, tabs...) become spaces, so the statement goes on one line.</summary>
    Friend Shared Function RemoveNonValidChar(ByVal p_strTexte As String) As String
        Dim sbTexte As New System.Text.StringBuilder(p_strTexte.Length)
        For Each chCaractere As Char In p_strTexte
            sbTexte.Append(If(Char.IsControl(chCaractere), " "c, chCaractere))
        Next
        Return sbTexte.ToString()
    End Function

End Class

Friend NotInheritable Class c

    ''' <summary>Value of a parameter that was never given one.</summary>
    Friend Shared ReadOnly cNull As Object = DBNull.Value

    ''' <summary>Message of a command run without an answer from the connection. Its text is not in the sources: reaching it throws.</summary>
    Friend Shared ReadOnly Property gsNoActiveConnection() As String
        Get
            Throw New claTexteMasqueException("c.gsNoActiveConnection")
        End Get
    End Property

End Class
