Imports System.Xml
Imports System.Globalization

''' <summary>
''' Reads the values of a script model: the text of an element and the flags a value holds.
''' The callers also name it ParseScript (project import).
''' </summary>
Friend NotInheritable Class claParseScript

#Region "Lecture"
    ''' <summary>
    ''' Text of an element on one line: the line breaks and tabs of the model's layout become
    ''' spaces. Values whose layout matters are read from InnerText instead.
    ''' </summary>
    Public Shared Function ReplaceString(ByVal p_oElement As XmlElement) As String
        Return p_oElement.InnerText.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
    End Function

    ''' <summary>
    ''' Flag held by a value: a Boolean as it is; a text "yes", "oui", "true" or "no", "non",
    ''' "false" in any case; a number True when it is not 0. Nothing, DBNull and any other value
    ''' give p_blnDefaut.
    ''' </summary>
    ''' <param name="p_oLecteur">Object reading the value (the callers pass Me).</param>
    Public Shared Function ParseBoolean(ByVal p_oLecteur As Object, ByVal p_oValeur As Object, ByVal p_blnDefaut As Boolean) As Boolean
        Dim dblValeur As Double

        If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return p_blnDefaut
        If TypeOf p_oValeur Is Boolean Then Return CBool(p_oValeur)

        Select Case Trim(CStr(p_oValeur)).ToLowerInvariant()
            Case "yes", "oui", "true"
                Return True
            Case "no", "non", "false"
                Return False
        End Select

        If Double.TryParse(CStr(p_oValeur), NumberStyles.Any, CultureInfo.InvariantCulture, dblValeur) Then
            Return dblValeur <> 0
        End If
        Return p_blnDefaut
    End Function
#End Region

#Region "Proxys"
    ''' <summary>Text of an element (ReplaceString).</summary>
    Friend Shared Function f_Texte_Element(Of T As XmlElement)(ByVal p_oElement As T, ByVal i As Integer, ByVal j As Integer) As String
        Return ReplaceString(p_oElement)
    End Function

    ''' <summary>Concatenation of texts (String.Concat).</summary>
    Friend Shared Function f_Concatener(ByVal p_tabTextes As String(), ByVal i As Integer, ByVal c As Char) As String
        Return String.Concat(p_tabTextes)
    End Function

    ''' <summary>Text of a value (CStr).</summary>
    Friend Shared Function f_Texte(ByVal p_oValeur As Object, ByVal i As Integer, ByVal c As Char) As String
        Return CStr(p_oValeur)
    End Function
#End Region

End Class
