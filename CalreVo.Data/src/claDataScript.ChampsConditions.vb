' Turns XML definitions into script text and submits each piece through ExecuteScalarScript, one
' piece per qualifying child node. ParseFields and ParseConditions each walk the matching children
' of the given element, copy the text of recognised grandchildren into locals, then pass those
' locals to BuildFieldText or BuildConditionText. The locals are set once before the outer loop
' and never reset, so a value read from one node carries into later nodes that lack that child.
' Both parsers return False at the first rejected piece, and their enumerators are disposed in
' Finally blocks on every exit path.
Option Explicit On
Option Strict On
Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region "Metodi Privati"

    ''' <summary>
    ''' Walks the matching child elements of element and submits one field script per qualifying
    ''' node. Returns False at the first piece ExecuteScalarScript rejects, and True otherwise, including when
    ''' nothing qualifies.
    ''' </summary>
    Private Function ParseFields(ByVal element As XmlElement) As Boolean

        Dim value1 As String
        Dim value2 As String
        Dim value3 As String
        Dim value4 As String
        Dim value5 As String
        Dim value6 As String
        Dim value7 As String
        Dim value8 As String
        Dim fieldText As String
        Dim nodeEnumerator As IEnumerator
        Dim childEnumerator As IEnumerator
        Dim node As XmlElement
        Dim child As XmlElement
        Dim childName As String

        value1 = String.Empty
        value2 = String.Empty
        value3 = String.Empty
        value4 = String.Empty
        value6 = String.Empty
        value7 = String.Empty
        value8 = String.Empty
        ' value5 starts from a preset value instead of empty, so that value is kept when the
        ' matching child is missing or blank.
        value5 = claSQLReader.Ⴐ(5, 871968874, 0)

        ' Each item is later cast with DirectCast to XmlElement, so a non-element node in this
        ' list would throw InvalidCastException and end the walk.
        nodeEnumerator = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(element, ChrW(&H348), ChrW(&H332)), 815, 880)
        Try
            Do While nodeEnumerator.MoveNext()

                node = DirectCast(nodeEnumerator.Current, XmlElement)

                ' Only nodes whose name gives a comparison result of zero are processed; every
                ' other node is skipped without any effect on the locals.
                If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(node, 184, ChrW(&HD8)), My.MyApplication.Ⴀ(1, 5, 987052100, "r"c), False, 290, ChrW(&H114)) = 0 Then

                    childEnumerator = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(node, "J"c, "0"c), 111, 48)
                    Try
                        Do While childEnumerator.MoveNext()

                            child = DirectCast(childEnumerator.Current, XmlElement)
                            childName = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(child, 235, ChrW(&H8B))

                            ' The branches are tested in order and the first match wins, so each
                            ' child sets at most one value, and a repeated child overwrites the
                            ' earlier one.
                            If Global.Proxys.Textes.f_Comparer(Of String, String)(childName, My.MyApplication.Ⴀ(4, 16, 987053594, ChrW(&H1F)), False, 148, ChrW(&HA2)) = 0 Then

                                value1 = claParseScript.f_Texte_Element(Of XmlElement)(child, 19, 90)

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, My.MyApplication.Ⴀ(7, 31, 987046166, ChrW(&HA7)), False, 965, ChrW(&H3F3)) = 0 Then

                                value2 = claParseScript.f_Texte_Element(Of XmlElement)(child, 255, 182)

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, My.MyApplication.Ⴀ(2, 20, 987053726, ChrW(&H12)), False, 672, ChrW(&H296)) = 0 Then

                                ' value3, value6 and value5 are only replaced when their text is
                                ' non-empty after f_Sans_Blancs, so a blank child leaves the
                                ' previous value in place.
                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(child, 951, 1022), 310, ChrW(&H157)), String.Empty, False, 524, ChrW(&H23A)) <> 0 Then
                                    value3 = claParseScript.f_Texte_Element(Of XmlElement)(child, 850, 795)
                                End If

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, My.MyApplication.Ⴀ(1, 16, 987052371, ChrW(&HC3)), False, 131, ChrW(&HB5)) = 0 Then

                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(child, 838, 783), 228, ChrW(&H85)), String.Empty, False, 100, "R"c) <> 0 Then
                                    value6 = claParseScript.f_Texte_Element(Of XmlElement)(child, 324, 269)
                                End If

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, claSQLReader.Ⴐ(29, 871968883, 3), False, 244, ChrW(&HC2)) = 0 Then

                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(child, 331, 258), 975, ChrW(&H3AE)), String.Empty, False, 921, ChrW(&H3AF)) <> 0 Then
                                    value5 = claParseScript.f_Texte_Element(Of XmlElement)(child, 125, 52)
                                End If

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, claSQLReader.Ⴐ(6, 871968888, 0), False, 841, ChrW(&H37F)) = 0 Then

                                ' value4, value7 and value8 take the raw InnerText with no blank
                                ' check, unlike the values read through f_Texte_Element, so an
                                ' empty child overwrites an earlier value with an empty string.
                                value4 = child.InnerText

                            ElseIf childName = claSQLReader.Ⴐ(28, 871968947, 0) Then

                                value7 = child.InnerText

                            ElseIf childName = claSQLReader.Ⴐ(16, 871969130, 8) Then

                                value8 = child.InnerText

                            End If
                        Loop
                    Finally
                        ' Disposal sits in Finally so the enumerator is released even when the
                        ' loop throws.
                        If TypeOf childEnumerator Is IDisposable Then
                            DirectCast(childEnumerator, IDisposable).Dispose()
                        End If
                    End Try

                    ' value1 is the required value; because it is never reset, once one node has
                    ' supplied it, later matching nodes also pass this test without their own
                    ' copy.
                    If value1 <> String.Empty Then
                        fieldText = BuildFieldText(value1, value2, value3, value4, value5, value6, value7, value8)

                        ' An early return leaves the remaining nodes unprocessed; pieces already
                        ' submitted by earlier iterations are not undone here.
                        If Not ExecuteScalarScript(fieldText) Then Return False
                    End If

                End If
            Loop
        Finally
            If TypeOf nodeEnumerator Is IDisposable Then
                DirectCast(nodeEnumerator, IDisposable).Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds the format text in two passes: first a template formatted with part1, then two
    ''' further fixed pieces appended, and finally String.Format fills the placeholders from all
    ''' eight parts.
    ''' </summary>
    Private Function BuildFieldText(ByVal part1 As String, ByVal part2 As String, ByVal part3 As String, ByVal part4 As String, ByVal part5 As String, ByVal part6 As String, ByVal part7 As String, ByVal part8 As String) As String

        Dim formatText As String

        formatText = claSQLReader.f_Formater(Of String, Object)(My.MyApplication.Ⴀ(6, 27, 987052157, "2"c), part1, 679, ChrW(&H2BA))
        formatText = claDataCommand.f_Concatener(Of String, String)(formatText, My.MyApplication.Ⴀ(1, 4, 987052065, "p"c), 639, 544)
        formatText = claDataCommand.f_Concatener(Of String, String)(formatText, My.MyApplication.Ⴀ(1, 18, 987052122, "Z"c), 500, 427)

        ' The argument order is not the parameter order: placeholder {2} receives part4 and {3}
        ' receives part3, while the others follow their position, so {0} is part1 and {7} is
        ' part8.
        Return String.Format(formatText, part1, part2, part4, part3, part5, part6, part7, part8)

    End Function

    ''' <summary>
    ''' Follows the same walk as ParseFields, using four values and BuildConditionText; value2 is
    ''' the required value, and the locals again persist across nodes.
    ''' </summary>
    Private Function ParseConditions(ByVal element As XmlElement) As Boolean

        Dim value1 As String
        Dim value2 As String
        Dim value3 As String
        Dim value4 As String
        Dim conditionText As String
        Dim nodeEnumerator As IEnumerator
        Dim childEnumerator As IEnumerator
        Dim node As XmlElement
        Dim child As XmlElement
        Dim childName As String

        value2 = String.Empty
        ' value1 starts from a preset value rather than empty, and only a non-blank child replaces
        ' it.
        value1 = claSQLReader.Ⴐ(22, 871968878, 4)
        value3 = String.Empty
        value4 = String.Empty

        nodeEnumerator = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(element, ChrW(&H256), ChrW(&H22C)), 387, 476)
        Try
            Do While nodeEnumerator.MoveNext()

                node = DirectCast(nodeEnumerator.Current, XmlElement)

                If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(node, 758, ChrW(&H296)), My.MyApplication.Ⴀ(3, 1, 987052183, ChrW(&HE1)), False, 783, ChrW(&H339)) = 0 Then

                    childEnumerator = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(node, ChrW(&H3F1), ChrW(&H38B)), 531, 588)
                    Try
                        Do While childEnumerator.MoveNext()

                            child = DirectCast(childEnumerator.Current, XmlElement)
                            childName = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(child, 749, ChrW(&H28D))

                            If Global.Proxys.Textes.f_Comparer(Of String, String)(childName, My.MyApplication.Ⴀ(1, 25, 987046160, ChrW(&HC3)), False, 382, ChrW(&H148)) = 0 Then

                                ' value2 is taken through f_Texte_Element without a blank check,
                                ' so it is set whenever the child exists, though an empty result
                                ' still fails the later test.
                                value2 = claParseScript.f_Texte_Element(Of XmlElement)(child, 61, 116)

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, claSQLReader.Ⴐ(27, 871968883, 3), False, 311, ChrW(&H101)) = 0 Then

                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(child, 675, 746), 756, ChrW(&H295)), String.Empty, False, 955, ChrW(&H38D)) <> 0 Then
                                    value1 = claParseScript.f_Texte_Element(Of XmlElement)(child, 135, 206)
                                End If

                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(childName, My.MyApplication.Ⴀ(8, 21, 987053716, ChrW(&H9C)), False, 710, ChrW(&H2F0)) = 0 Then

                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(child, 779, 834), 260, ChrW(&H165)), String.Empty, False, 421, ChrW(&H193)) <> 0 Then
                                    value3 = claParseScript.f_Texte_Element(Of XmlElement)(child, 428, 485)
                                End If

                            ElseIf childName = claSQLReader.Ⴐ(12, 871968815, 8) Then

                                ' value4 takes the raw InnerText and is matched with plain string
                                ' equality, as in ParseFields.
                                value4 = child.InnerText

                            End If
                        Loop
                    Finally
                        If TypeOf childEnumerator Is IDisposable Then
                            DirectCast(childEnumerator, IDisposable).Dispose()
                        End If
                    End Try

                    ' A node contributes a condition only when value2 is non-empty at this point,
                    ' which may be a value left over from an earlier node.
                    If value2 <> String.Empty Then
                        conditionText = BuildConditionText(value1, value2, value3, value4)

                        ' Processing stops at the first condition ExecuteScalarScript rejects.
                        If Not ExecuteScalarScript(conditionText) Then Return False
                    End If

                End If
            Loop
        Finally
            If TypeOf nodeEnumerator Is IDisposable Then
                DirectCast(nodeEnumerator, IDisposable).Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Produces the condition text as a head built from part2 and part3, then one of two tails
    ''' chosen by part3, then a fixed terminator.
    ''' </summary>
    Private Function BuildConditionText(ByVal part1 As String, ByVal part2 As String, ByVal part3 As String, ByVal part4 As String) As String

        Dim result As String

        result = My.MyComputer.f_Formater(Of Object, Object, String)(claSQLReader.Ⴐ(20, 871969137, 5), part2, part3, 561, ChrW(&H253))

        ' The test measures part3 after f_Sans_Blancs; for example, a measured length of 3 selects
        ' the first tail, and any result of zero or below selects the second.
        If claDataObjectProvider.f_Longueur_Ou_Entier(Of String)(claOraAdapter.f_Sans_Blancs(Of String)(part3, 533, ChrW(&H274)), 686, 752) > 0 Then
            ' Both tails receive all four parts in the same order {part1, part2, part3, part4};
            ' they differ in their format text and in being joined through FormatOf and
            ' f_Concatener rather than String.Format and &.
            result = claDataCommand.f_Concatener(Of String, String)(result, FormatOf(Of String)(claSQLReader.Ⴐ(29, 871970347, 8), New Object() {part1, part2, part3, part4}, 366, 331), 646, 729)
        Else
            result = result & String.Format(claSQLReader.Ⴐ(23, 871970379, 6), part1, part2, part3, part4)
        End If

        ' The terminator is appended on both paths, so every condition text ends the same way.
        result = result & My.MyApplication.Ⴀ(8, 9, 987052115, ":"c)

        Return result

    End Function

#End Region

End Class
