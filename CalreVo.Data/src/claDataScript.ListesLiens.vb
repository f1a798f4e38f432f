' Turns link and list definitions from an XML element into script text and runs each one, and also
' appends object and closing lines to a shared script list. CreateLinks and CreateLists walk the
' child elements and read each definition's properties by tag name. They pass those properties to
' BuildLinkScript or BuildListScript and hand the resulting text to ExecuteScalarScript, stopping
' at the first failure. AddObjectScript and AddScriptEnd instead append lines to _lstScript, which
' must already hold a list before they are called.
Imports System.Xml

Partial Public MustInherit Class claDataScript

    Private _sScript As String
    ''' <summary>
    ''' Collects script lines in the order they are added; the two Add helpers only append and never
    ''' clear it.
    ''' </summary>
    Private _lstScript As List(Of String)

    Private Sub AddObjectScript(ByVal sName As String)
        Dim sRepertoire As String = String.Empty
        Dim sObjectName As String = "" & sName

        ' The folder value obtained here is placed before the object name twice in the first line,
        ' so it must be known before that line is built.
        DetermineRepertoireBase(Me._oDataConnection, sRepertoire)

        Me._lstScript.Add("" & sObjectName & "" & sObjectName & "" & sRepertoire & sObjectName & "" & _
                          sObjectName & "" & sRepertoire & sObjectName & "")
        Me._lstScript.Add("" & sObjectName & "")
        Me._lstScript.Add("" & sObjectName)
    End Sub

    Private Sub AddScriptEnd()
        Me._lstScript.Add("")
        Me._lstScript.Add("")
        Me._lstScript.Add(String.Format("", "", "", "", ""))
    End Sub

    Private Function CreateLinks(ByVal xeDefinition As XmlElement) As Boolean
        Dim sObjectName As String = String.Empty
        Dim sName As String = String.Empty
        Dim sParam1 As String = String.Empty
        Dim sParam2 As String = String.Empty
        Dim sParam3 As String = String.Empty
        Dim sScript As String = String.Empty
        Dim sTag As String

        ' The loop variable is typed XmlElement, so any child that is not an element, such as a
        ' comment or text node, raises a cast error instead of being skipped.
        For Each xeLink As XmlElement In xeDefinition.ChildNodes
            If xeLink.Name = "" Then
                sName = String.Empty
                sObjectName = String.Empty
                sParam1 = String.Empty
                sParam2 = String.Empty
                sParam3 = String.Empty
                For Each xeProperty As XmlElement In xeLink.ChildNodes
                    sTag = xeProperty.Name
                    If sTag = "" Then
                        sName = xeProperty.InnerText
                    ElseIf sTag = "" Then
                        sObjectName = xeProperty.InnerText
                    ElseIf sTag = "" Then
                        sParam1 = xeProperty.InnerText
                    ElseIf sTag = "" Then
                        sParam2 = xeProperty.InnerText
                    ElseIf sTag = "" Then
                        sParam3 = xeProperty.InnerText
                    End If
                Next

                ' The fields are reset for each link, so a link that omits a property
                ' uses an empty value. Links with no object name run
                ' nothing.
                If sObjectName <> String.Empty Then
                    sScript = BuildLinkScript(sName, sObjectName, sParam1, sParam2, sParam3)
                    ' A failed run returns False at once, so later links in the definition are not
                    ' created, while links already run stay in place.
                    If Not ExecuteScalarScript(sScript) Then
                        Return False
                    End If
                End If
            End If
        Next

        Return True
    End Function

    Private Function BuildLinkScript(ByVal sName As String, ByVal sObjectName As String, ByVal sParam1 As String, _
                                     ByVal sParam2 As String, ByVal sParam3 As String) As String
        ' The link name is the last format argument, after the object name and the three
        ' parameters.
        Return String.Format("", sObjectName, sParam1, sParam2, sParam3, sName)
    End Function

    Private Function CreateLists(ByVal xeDefinition As XmlElement) As Boolean
        Dim sObjectName As String = String.Empty
        Dim sOption As String = ""
        Dim sScript As String = String.Empty
        ' Starts as a one-element array holding no value, so a list without a values property
        ' still produces a list script.
        Dim arrValues(0) As String
        Dim sTag As String
        Dim i As Integer

        For Each xeList As XmlElement In xeDefinition.ChildNodes
            If xeList.Name = "" Then
                For Each xeProperty As XmlElement In xeList.ChildNodes
                    sTag = xeProperty.Name
                    If sTag = "" Then
                        sObjectName = xeProperty.InnerText
                    ElseIf sTag = "" Then
                        ' A blank or whitespace-only option is ignored, so sOption keeps whatever
                        ' value it already had.
                        If Trim(xeProperty.InnerText) <> String.Empty Then
                            sOption = xeProperty.InnerText
                        End If
                    ElseIf sTag = "" Then
                        ' The array is resized to the number of value nodes; with none it becomes
                        ' empty, and BuildListScript then returns an empty string.
                        ReDim arrValues(xeProperty.ChildNodes.Count - 1)
                        For i = 0 To xeProperty.ChildNodes.Count - 1
                            arrValues(i) = xeProperty.ChildNodes(i).InnerText
                        Next
                    End If
                Next

                If sObjectName <> String.Empty Then
                    sScript = BuildListScript(sObjectName, sOption, arrValues)
                    If Not ExecuteScalarScript(sScript) Then
                        Return False
                    End If
                End If
            End If
        Next

        Return True
    End Function

    Private Function BuildListScript(ByVal sObjectName As String, ByVal sOption As String, ByVal arrValues As String()) As String
        Dim sValues As String = String.Empty
        Dim sResult As String
        Dim i As Integer

        If arrValues.Length > 0 Then
            sResult = String.Format("", sObjectName)
            ' Every value except the last gets a separator appended, and the last gets the closing
            ' text; for values a, b, c the loop adds a and b, then the next step adds c.
            For i = 0 To arrValues.Length - 2
                sValues = sValues & arrValues(i) & ""
            Next
            sValues = sValues & arrValues(arrValues.Length - 1) & ""
            sResult &= String.Format("", sObjectName, sOption, sValues)
            sResult = sResult & ""
        Else
            ' An empty array yields an empty script rather than a partial header.
            sResult = String.Empty
        End If

        Return sResult
    End Function

End Class
