' Holds plain field-only records nested in claDataScript: stColonne pairs a name, a required flag
' and a string value, while stScript groups a script's naming, version range, order, flags and
' information list.
Imports System.Collections.Generic

Partial Public MustInherit Class claDataScript


#Region "Classes and Structures"

    Friend NotInheritable Class stColonne
        Friend strNom As String
        Friend blnObligatoire As Boolean
        Friend strValeur As String

        Friend Sub New()
        End Sub
    End Class

    Friend NotInheritable Class stScript
        Friend strNom As String
        Friend strFichier As String
        Friend strDescription As String
        Friend strVersionDebut As String
        Friend strVersionFin As String
        Friend intOrdre As Integer
        Friend blnActif As Boolean
        Friend blnExecute As Boolean
        ''' <summary>
        ''' Neither the field nor the constructor creates this list, so it stays Nothing until a
        ''' caller assigns one.
        ''' </summary>
        Friend lstInformations As List(Of stInformationScript)

        Friend Sub New()
        End Sub
    End Class

#End Region


End Class
