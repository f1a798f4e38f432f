Partial Public Class stInformationScript

    ''' <summary>
    ''' Parameter mark the script generator adds to its default list of values. Its value is not in
    ''' the sources: reaching it throws.
    ''' </summary>
    Friend Shared ReadOnly Property ParameterString() As String
        Get
            Throw New claTexteMasqueException("stInformationScript.ParameterString")
        End Get
    End Property

End Class
