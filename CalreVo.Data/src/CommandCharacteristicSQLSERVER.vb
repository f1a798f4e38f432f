''' <summary>
''' Characters of a SQL Server command that the script generator puts around its default list of
''' values. Their values are not in the sources: none is filled in, reaching one throws.
''' </summary>
Friend NotInheritable Class CommandCharacteristicSQLSERVER

    Friend Shared ReadOnly Property InitialCharacter() As String
        Get
            Throw New claTexteMasqueException("CommandCharacteristicSQLSERVER.InitialCharacter")
        End Get
    End Property

    Friend Shared ReadOnly Property TerminateCharacter() As String
        Get
            Throw New claTexteMasqueException("CommandCharacteristicSQLSERVER.TerminateCharacter")
        End Get
    End Property

End Class
