Option Strict Off
Option Explicit On

Imports System.Xml

Partial Public MustInherit Class claDataScript

	Private u As String


	''' <summary>
	''' Each child of element whose name matches is read for a type and a table, and a query is
	''' submitted when the table is non-empty. The result is False at the first query
	''' ExecuteScalarScript rejects, and True otherwise, including when nothing qualifies.
	''' </summary>
	Private Function CheckTypeColumns(ByVal element As XmlElement) As Boolean

		' The enumerator starts as Nothing so the Finally block can test it. If the enumerator
		' call throws, TypeOf Nothing Is IDisposable is False and Dispose is skipped.
		Dim appInfoList As IEnumerator = Nothing
		Dim appInfoNode As XmlElement
		Dim sourceList As IEnumerator = Nothing
		Dim sourceNode As XmlElement
		Dim strKey As String
		Dim strType As String
		Dim strTable As String
		Dim strSql As String

		' strTable and strType are declared outside the loops, so values carry over from one
		' qualifying node to the next when a later node omits a child.
		strTable = String.Empty
		' strType starts with a default that survives until a child supplies non-empty text.
		strType = claSQLReader.Ⴐ(5, 871968878, 4)
		strSql = String.Empty

		Try

			appInfoList = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(element, ChrW(&H148), ChrW(&H132)), 624, 559)

			While appInfoList.MoveNext()

				' CType throws InvalidCastException for any child node that is not an element.
				appInfoNode = CType(appInfoList.Current, XmlElement)

				If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(appInfoNode, 979, ChrW(&H3B3)), claSQLReader.Ⴐ(9, 871970739, 3), False, 347, ChrW(&H16D)) = 0 Then

					Try

						sourceList = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(appInfoNode, ChrW(&H1F8), ChrW(&H182)), 918, 969)

						While sourceList.MoveNext()

							sourceNode = CType(sourceList.Current, XmlElement)
							strKey = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(sourceNode, 993, ChrW(&H381))

							If Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, claSQLReader.Ⴐ(8, 871968882, 2), False, 586, ChrW(&H27C)) = 0 Then

								' strType is replaced only when the text is non-empty after
								' f_Sans_Blancs, whereas strTable below is assigned even when its
								' text is empty.
								If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 838, 783), 605, ChrW(&H23C)), String.Empty, False, 765, ChrW(&H2CB)) <> 0 Then
									strType = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 136, 193)
								End If

							ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, My.MyApplication.Ⴀ(2, 26, 987053672, ChrW(&H8B)), False, 598, ChrW(&H260)) = 0 Then

								strTable = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 101, 44)
							End If

						End While

					Finally
						' Disposal runs on every exit from the inner loop, including the Return
						' False below, which passes through both Finally blocks.
						If TypeOf sourceList Is IDisposable Then
							DirectCast(sourceList, IDisposable).Dispose()
						End If
					End Try

					' A node without a table is skipped and is not a failure, but a table left by
					' an earlier node makes a later node submit again.
					If strTable <> String.Empty Then
						strSql = BuildTypeColumnQuery(strType, strTable)
						If Not ExecuteScalarScript(strSql) Then
							Return False
						End If
					End If

				End If

			End While

		Finally
			If TypeOf appInfoList Is IDisposable Then
				DirectCast(appInfoList, IDisposable).Dispose()
			End If
		End Try

		Return True

	End Function


	''' <summary>
	''' The query is built from a template filled with strTable, then a template filled with strType
	''' and strTable, then a fixed suffix.
	''' </summary>
	Private Function BuildTypeColumnQuery(ByVal strType As String, ByVal strTable As String) As String

		Dim strSql As String

		strSql = String.Empty
		strSql = claSQLReader.f_Formater(Of String, Object)(My.MyApplication.Ⴀ(6, 15, 987052207, "q"c), strTable, 201, ChrW(&HD4))
		strSql = claDataCommand.f_Concatener(Of String, String)(strSql, My.MyComputer.f_Formater(Of Object, Object, String)(My.MyApplication.Ⴀ(1, 1, 987052901, ","c), strType, strTable, 251, ChrW(&H99)), 225, 190)
		strSql = strSql & My.MyApplication.Ⴀ(7, 21, 987052124, ChrW(&HC))

		Return strSql

	End Function


	''' <summary>
	''' This uses the same two-level walk as CheckTypeColumns. Here the type has a default, and both
	''' precision and scale are required before BuildLengthColumnQuery is called.
	''' </summary>
	Private Function CheckLengthColumns(ByVal element As XmlElement) As Boolean

		Dim appInfoList As IEnumerator = Nothing
		Dim appInfoNode As XmlElement
		Dim sourceList As IEnumerator = Nothing
		Dim sourceNode As XmlElement
		Dim strKey As String
		Dim strType As String
		Dim strPrecision As String
		Dim strScale As String
		Dim strSql As String

		strPrecision = String.Empty
		strScale = String.Empty
		' strType starts with a default, and only a child whose text is non-empty after
		' f_Sans_Blancs replaces it.
		strType = claSQLReader.Ⴐ(31, 871968874, 0)
		strSql = String.Empty

		Try

			appInfoList = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(element, ChrW(&H258), ChrW(&H222)), 314, 357)

			While appInfoList.MoveNext()

				appInfoNode = CType(appInfoList.Current, XmlElement)

				If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(appInfoNode, 686, ChrW(&H2CE)), claSQLReader.Ⴐ(8, 871970750, 2), False, 927, ChrW(&H3A9)) = 0 Then

					Try

						sourceList = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(appInfoNode, "%"c, "_"c), 669, 706)

						While sourceList.MoveNext()

							sourceNode = CType(sourceList.Current, XmlElement)
							strKey = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(sourceNode, 893, ChrW(&H31D))

							If Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, claSQLReader.Ⴐ(26, 871968881, 1), False, 801, ChrW(&H317)) = 0 Then

								If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 282, 339), 224, ChrW(&H81)), String.Empty, False, 420, ChrW(&H192)) <> 0 Then
									strType = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 393, 448)
								End If

							ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, My.MyApplication.Ⴀ(5, 0, 987046164, ChrW(&HAE)), False, 707, ChrW(&H2F5)) = 0 Then

								strPrecision = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 862, 791)

							ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, My.MyApplication.Ⴀ(4, 27, 987052166, ChrW(&HD3)), False, 270, ChrW(&H138)) = 0 Then

								strScale = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 786, 859)
							End If

						End While

					Finally
						If TypeOf sourceList Is IDisposable Then
							DirectCast(sourceList, IDisposable).Dispose()
						End If
					End Try

					' Both values must be present. With precision "10" and scale "" nothing is
					' submitted, and with precision "10" and scale "2" the query runs.
					If strScale <> String.Empty AndAlso strPrecision <> String.Empty Then
						strSql = BuildLengthColumnQuery(strType, strPrecision, strScale)
						If Not ExecuteScalarScript(strSql) Then
							Return False
						End If
					End If

				End If

			End While

		Finally
			If TypeOf appInfoList Is IDisposable Then
				DirectCast(appInfoList, IDisposable).Dispose()
			End If
		End Try

		Return True

	End Function


	''' <summary>
	''' The first template receives precision and scale. The second receives type, precision and
	''' scale in that order through claBaseSQLSERVER.f_Formater, and a fixed suffix closes the text.
	''' </summary>
	Private Function BuildLengthColumnQuery(ByVal strType As String, ByVal strPrecision As String, ByVal strScale As String) As String

		Dim strSql As String

		strSql = String.Empty
		strSql = My.MyComputer.f_Formater(Of Object, Object, String)(My.MyApplication.Ⴀ(4, 28, 987052815, ChrW(&H15)), strPrecision, strScale, 118, ChrW(&H14))
		strSql = claDataCommand.f_Concatener(Of String, String)(strSql, claBaseSQLSERVER.f_Formater(Of Object, Object, Object, String)(My.MyApplication.Ⴀ(5, 0, 987052635, " "c), strType, strPrecision, strScale, 956, 964), 368, 303)
		strSql = strSql & My.MyApplication.Ⴀ(4, 10, 987052127, ":"c)

		Return strSql

	End Function


	''' <summary>
	''' This uses the same two-level walk for owner, table and column. The owner carries the
	''' default, and only the column is required.
	''' </summary>
	Private Function CheckSourceColumns(ByVal element As XmlElement) As Boolean

		Dim appInfoList As IEnumerator = Nothing
		Dim appInfoNode As XmlElement
		Dim sourceList As IEnumerator = Nothing
		Dim sourceNode As XmlElement
		Dim strKey As String
		Dim strOwner As String
		Dim strTable As String
		Dim strColumn As String
		Dim strSql As String

		strTable = String.Empty
		strColumn = String.Empty
		' strOwner keeps this default unless its child yields text that is non-empty after
		' f_Sans_Blancs.
		strOwner = claSQLReader.Ⴐ(29, 871968875, 1)
		strSql = String.Empty

		Try

			appInfoList = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(element, ChrW(&H18), "b"c), 610, 573)

			While appInfoList.MoveNext()

				appInfoNode = CType(appInfoList.Current, XmlElement)

				If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(appInfoNode, 637, ChrW(&H21D)), My.MyApplication.Ⴀ(5, 20, 987052663, ChrW(&HC9)), False, 117, "C"c) = 0 Then

					Try

						sourceList = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(appInfoNode, ChrW(&H244), ChrW(&H23E)), 128, 223)

						While sourceList.MoveNext()

							sourceNode = CType(sourceList.Current, XmlElement)
							strKey = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(sourceNode, 561, ChrW(&H251))

							If Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, claSQLReader.Ⴐ(10, 871968888, 8), False, 576, ChrW(&H276)) = 0 Then

								If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 194, 139), 525, ChrW(&H26C)), String.Empty, False, 843, ChrW(&H37D)) <> 0 Then
									strOwner = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 166, 239)
								End If

							ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, My.MyApplication.Ⴀ(4, 8, 987046165, "N"c), False, 357, ChrW(&H153)) = 0 Then

								strTable = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 878, 807)

							ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(strKey, My.MyApplication.Ⴀ(1, 20, 987052573, "a"c), False, 115, "E"c) = 0 Then

								strColumn = claParseScript.f_Texte_Element(Of XmlElement)(sourceNode, 676, 749)
							End If

						End While

					Finally
						If TypeOf sourceList Is IDisposable Then
							DirectCast(sourceList, IDisposable).Dispose()
						End If
					End Try

					' strTable is not checked, so a node with a column but no table still submits
					' a query with whatever strTable holds, which may be empty.
					If strColumn <> String.Empty Then
						strSql = BuildSourceColumnQuery(strOwner, strTable, strColumn)
						If Not ExecuteScalarScript(strSql) Then
							Return False
						End If
					End If

				End If

			End While

		Finally
			If TypeOf appInfoList Is IDisposable Then
				DirectCast(appInfoList, IDisposable).Dispose()
			End If
		End Try

		Return True

	End Function


	''' <summary>
	''' The column fills the first template. Owner, table and column fill the second in that order
	''' through claBaseSQLSERVER.f_Formater, and a fixed suffix ends the query.
	''' </summary>
	Private Function BuildSourceColumnQuery(ByVal strOwner As String, ByVal strTable As String, ByVal strColumn As String) As String

		Dim strSql As String

		strSql = String.Empty
		strSql = claSQLReader.f_Formater(Of String, Object)(My.MyApplication.Ⴀ(8, 14, 987052569, ChrW(&H9E)), strColumn, 448, ChrW(&H1DD))
		strSql = claDataCommand.f_Concatener(Of String, String)(strSql, claBaseSQLSERVER.f_Formater(Of Object, Object, Object, String)(My.MyApplication.Ⴀ(1, 30, 987052739, ChrW(&H97)), strOwner, strTable, strColumn, 726, 686), 84, 11)
		strSql = strSql & My.MyApplication.Ⴀ(5, 8, 987052126, ChrW(&H99))

		Return strSql

	End Function

End Class
