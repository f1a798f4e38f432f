''' <summary>
''' Raised when a path reaches a text the sources hide or do not hold: the obfuscated string helpers
''' (claSQLReader.Ⴐ, My.MyApplication.Ⴀ), the My.Resources.T0xxx SQL texts, the renamed constants of
''' claOraAdapter, the SQL phrases of claDataScript and the settings the configuration lacks.
''' </summary>
''' <remarks>Nothing is decoded or filled in: the path stops here, loudly.</remarks>
Public Class claTexteMasqueException
    Inherits InvalidOperationException

    Public Sub New(ByVal p_strSource As String)
        MyBase.New("Texte masqué, absent des sources : " & p_strSource)
    End Sub

End Class
