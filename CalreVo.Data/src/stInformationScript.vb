''' <summary>
''' Classe contenant les inforamtions requises par le script pour la conversion
''' </summary>
Public Class stInformationScript

    ''' <summary>
    ''' No constructor sets these fields: strings start as Nothing, revisions at zero and
    ''' blnMultiPasse at False.
    ''' </summary>
    Public strDescription As String
    Public strNumVersionProgramme As String
    Public strNumVersionApplication As String
    Public strNumVersionResultat As String
    Public intNumRevisionApplication As Integer
    Public intNumRevisionResultat As Integer
    Public strCodeProgramme As String
    Public blnMultiPasse As Boolean
    Public strChemin As String

End Class
