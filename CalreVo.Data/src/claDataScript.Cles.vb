Partial Public MustInherit Class claDataScript
#Region " Variables "
    Private v As String
#End Region

#Region " Methods "
#Region " Public "
#End Region

#Region " Private / Friend "
    ''' <summary>
    ''' Each child of p_oElement whose name matches is read for four parts, and a script is
    ''' submitted for it only when both thirdPart and fourthPart are non-empty. The result is False
    ''' at the first script ExecuteScalarScript rejects, and True otherwise, including when no
    ''' element qualifies.
    ''' </summary>
    Private Function ProcessFourPartElements(ByVal p_oElement As System.Xml.XmlElement) As Boolean
        ' All four parts are declared outside the loop, so a qualifying element that lacks a child
        ' keeps the value left by the previous qualifying element.
        Dim secondPart As String = String.Empty
        Dim thirdPart As String = String.Empty
        ' firstPart is the only part with a starting default, and an empty child for it keeps that
        ' default instead of blanking it.
        Dim firstPart As String = claSQLReader.Ⴐ(22, 871968879, 5)
        Dim fourthPart As String = String.Empty
        Dim script As String = String.Empty
        ' Each item is converted to XmlElement by the For Each, so an item of any other node type
        ' makes the loop throw.
        For Each element As System.Xml.XmlElement In claOraReader.f_Noeuds_Enfants(Of System.Xml.XmlNode)(p_oElement, "Ω"c, "ϓ"c)
            If Global.Proxys.ElementsXml.f_Nom(Of System.Xml.XmlElement)(element, 358, "Ć"c) = My.MyApplication.Ⴀ(5, 10, 987052172, "û"c) Then
                For Each child As System.Xml.XmlElement In claOraReader.f_Noeuds_Enfants(Of System.Xml.XmlNode)(element, "-"c, "W"c)
                    ' Only the first Case whose value equals the name runs, so a child matching
                    ' two Case values sets only the earlier part.
                    Select Case Global.Proxys.ElementsXml.f_Nom(Of System.Xml.XmlElement)(child, 666, "˺"c)
                        Case claSQLReader.Ⴐ(17, 871968886, 6)
                            If claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 304, 377), 534, "ɷ"c) <> String.Empty Then
                                ' firstPart is replaced only when the child's text is still
                                ' non-empty after f_Sans_Blancs. secondPart, thirdPart and
                                ' fourthPart below take the text as it is, even when it is empty.
                                firstPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 125, 52)
                            End If
                        Case My.MyApplication.Ⴀ(4, 22, 987046165, "K"c)
                            secondPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 30, 87)
                        Case My.MyApplication.Ⴀ(5, 14, 987052167, "$"c)
                            thirdPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 493, 420)
                        Case claSQLReader.Ⴐ(15, 871968801, 6)
                            fourthPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 640, 713)
                    End Select
                Next

                ' An element that lacks either thirdPart or fourthPart is skipped without counting
                ' as a failure.
                If thirdPart <> String.Empty Then
                    If fourthPart <> String.Empty Then
                        script = BuildFourPartScript(firstPart, secondPart, thirdPart, fourthPart)
                        ' A rejection ends the walk at once, and scripts already submitted for
                        ' earlier elements are left as they are.
                        If ExecuteScalarScript(script) = False Then Return False
                    End If
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' The script is built in three steps: a template filled with secondPart and thirdPart, then a
    ''' second template filled with all four parts in order, then a fixed suffix.
    ''' </summary>
    Private Function BuildFourPartScript(ByVal firstPart As String, ByVal secondPart As String, ByVal thirdPart As String, ByVal fourthPart As String) As String
        Dim script As String = String.Empty

        script = My.MyComputer.f_Formater(Of Object, Object, String)(claSQLReader.Ⴐ(9, 871970423, 6), secondPart, thirdPart, 358, "Ą"c)
        script = claDataCommand.f_Concatener(Of String, String)(script, FormatOf(Of String)(claSQLReader.Ⴐ(22, 871970590, 3), New Object() {firstPart, secondPart, thirdPart, fourthPart}, 830, 795), 857, 774)
        script = script + My.MyApplication.Ⴀ(0, 0, 987052123, "Ó"c)
        Return script
    End Function

    ''' <summary>
    ''' This follows the same flow as ProcessFourPartElements, but with two parts. secondPart is
    ''' mandatory and firstPart carries the default.
    ''' </summary>
    Private Function ProcessPrimaryItems(ByVal p_oElement As System.Xml.XmlElement) As Boolean
        Dim secondPart As String = String.Empty
        Dim firstPart As String = claSQLReader.Ⴐ(27, 871968875, 1)
        Dim script As String = String.Empty
        For Each element As System.Xml.XmlElement In claOraReader.f_Noeuds_Enfants(Of System.Xml.XmlNode)(p_oElement, "Ɏ"c, "ȴ"c)
            If Global.Proxys.ElementsXml.f_Nom(Of System.Xml.XmlElement)(element, 413, "ǽ"c) = My.MyApplication.Ⴀ(7, 17, 987052220, "~"c) Then
                For Each child As System.Xml.XmlElement In claOraReader.f_Noeuds_Enfants(Of System.Xml.XmlNode)(element, "ǣ"c, "ƙ"c)
                    Select Case Global.Proxys.ElementsXml.f_Nom(Of System.Xml.XmlElement)(child, 94, ">"c)
                        Case claSQLReader.Ⴐ(9, 871968884, 4)
                            If claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 241, 184), 64, "!"c) <> String.Empty Then
                                firstPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 790, 863)
                            End If
                        Case My.MyApplication.Ⴀ(7, 19, 987046166, ChrW(&H84))
                            secondPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 977, 920)
                    End Select
                Next

                If secondPart <> String.Empty Then
                    ' BuildTwoPartScript is declared As Object but always returns a String, so
                    ' CStr gives back the same text.
                    script = CStr(BuildTwoPartScript(firstPart, secondPart))
                    If ExecuteScalarScript(script) = False Then Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' This builder is shared by ProcessPrimaryItems and ProcessSecondaryItems, so changing it
    ''' changes the scripts of both. It formats a template with secondPart, appends a template
    ''' filled with firstPart and then secondPart, and ends with a fixed suffix.
    ''' </summary>
    Private Function BuildTwoPartScript(ByVal firstPart As String, ByVal secondPart As String) As Object
        Dim script As String = String.Empty

        script = claSQLReader.f_Formater(Of String, Object)(claSQLReader.Ⴐ(4, 871970642, 3), secondPart, 107, "v"c)
        script = claDataCommand.f_Concatener(Of String, String)(script, My.MyComputer.f_Formater(Of Object, Object, String)(claSQLReader.Ⴐ(6, 871970707, 3), firstPart, secondPart, 63, "]"c), 634, 549)
        script = script + My.MyApplication.Ⴀ(4, 14, 987052127, "Ç"c)
        Return script
    End Function

    ''' <summary>
    ''' The flow is identical to ProcessPrimaryItems. Only the element and child names that are
    ''' matched and the default of firstPart differ.
    ''' </summary>
    Private Function ProcessSecondaryItems(ByVal p_oElement As System.Xml.XmlElement) As Boolean
        Dim secondPart As String = String.Empty
        Dim firstPart As String = claSQLReader.Ⴐ(10, 871968876, 6)
        Dim script As String = String.Empty
        For Each element As System.Xml.XmlElement In claOraReader.f_Noeuds_Enfants(Of System.Xml.XmlNode)(p_oElement, ChrW(&H329), ChrW(&H353))
            If Global.Proxys.ElementsXml.f_Nom(Of System.Xml.XmlElement)(element, 124, ChrW(&H1C)) = My.MyApplication.Ⴀ(4, 31, 987052215, "Q"c) Then
                For Each child As System.Xml.XmlElement In claOraReader.f_Noeuds_Enfants(Of System.Xml.XmlNode)(element, ChrW(&H32D), ChrW(&H357))
                    Select Case Global.Proxys.ElementsXml.f_Nom(Of System.Xml.XmlElement)(child, 283, "Ż"c)
                        Case claSQLReader.Ⴐ(29, 871968883, 3)
                            If claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 107, 34), 336, "ı"c) <> String.Empty Then
                                firstPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 779, 834)
                            End If
                        Case claSQLReader.Ⴐ(29, 871970734, 4)
                            secondPart = claParseScript.f_Texte_Element(Of System.Xml.XmlElement)(child, 995, 938)
                    End Select
                Next

                ' Parts again persist across elements. An element without its own second-part
                ' child, coming after one that had it, is submitted again with the earlier
                ' secondPart.
                If secondPart <> String.Empty Then
                    script = CStr(BuildTwoPartScript(firstPart, secondPart))
                    If ExecuteScalarScript(script) = False Then Return False
                End If
            End If
        Next

        Return True
    End Function

#End Region
#End Region
End Class
