Imports System.Data.OleDb
Imports System.Xml
Imports System
Imports System.Collections

Partial Public MustInherit Class claDataScript

    Private ac As String
    Private ad As String

    ''' <summary>
    ''' Walks the child elements of the given node and, for each one whose name matches either of
    ''' two names, collects its property children into a type, a code and a column code, plus a
    ''' value for the second name. It then builds one column script and runs it with
    ''' ExecuteScalarScript. Returns False at the first script that fails, leaving later children
    ''' unrun, and True once every child has been processed.
    ''' </summary>
    Private Function fct_Script_Schema_TAB(ByVal argNodeServer As XmlElement) As Boolean

        Dim _lst_Tables As IEnumerator
        Dim _node_Table As XmlElement
        Dim _lst_Colonnes As IEnumerator
        Dim _node_Col As XmlElement
        Dim _name_node As String
        Dim _code As String
        Dim _code_Column As String
        Dim _type_attrib As String
        Dim _value_script_column As String
        Dim _schema_column As String

        ' Only _code_Column and _type_attrib are reset for each table below. _code and
        ' _value_script_column keep the previous matching table's value when a later table omits
        ' that property.
        _code = String.Empty
        _code_Column = String.Empty
        _value_script_column = String.Empty
        _type_attrib = claSQLReader.Ⴐ(30, 871968876, 6)
        _schema_column = String.Empty

        ' The Try/Finally pairs below dispose each enumerator when it implements IDisposable. They
        ' also run when Return False leaves a loop early.
        _lst_Tables = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(argNodeServer, ChrW(&H122), ChrW(&H158)), 818, 877)
        Try
            Do While _lst_Tables.MoveNext

                ' CType throws InvalidCastException if a child is not an element, for example a
                ' comment node under the server node.
                _node_Table = CType(_lst_Tables.Current, XmlElement)
                _code_Column = String.Empty
                ' The type starts from a fixed value for each table. A table without a usable type
                ' property therefore falls back to this value rather than inheriting the previous
                ' table's type.
                _type_attrib = claSQLReader.Ⴐ(9, 871968876, 6)

                If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(_node_Table, 86, "6"c), _
                    My.MyApplication.Ⴀ(5, 11, 987053813, ChrW(&H9F)), False, 569, ChrW(&H20F)) = 0 Then

                    _lst_Colonnes = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(_node_Table, ChrW(&HA5), ChrW(&HDF)), 792, 839)
                    Try
                        Do While _lst_Colonnes.MoveNext

                            _node_Col = CType(_lst_Colonnes.Current, XmlElement)
                            _name_node = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(_node_Col, 572, ChrW(&H25C))

                            If Global.Proxys.Textes.f_Comparer(Of String, String)(_name_node, claSQLReader.Ⴐ(1, 871968880, 0), False, 137, ChrW(&HBF)) = 0 Then
                                ' The type is replaced only when f_Sans_Blancs of the element's
                                ' text compares unequal to an empty string. Otherwise the value
                                ' set at the start of the table stays.
                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(_node_Col, 2, 75), 837, ChrW(&H324)), _
                                    String.Empty, False, 494, ChrW(&H1D8)) <> 0 Then
                                    _type_attrib = claParseScript.f_Texte_Element(Of XmlElement)(_node_Col, 300, 357)
                                End If
                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(_name_node, My.MyApplication.Ⴀ(3, 11, 987046162, ChrW(&HD1)), False, 479, ChrW(&H1E9)) = 0 Then
                                _code = claParseScript.f_Texte_Element(Of XmlElement)(_node_Col, 33, 104)
                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(_name_node, My.MyApplication.Ⴀ(7, 2, 987053593, ChrW(&HB7)), False, 933, ChrW(&H393)) = 0 Then
                                _code_Column = claParseScript.f_Texte_Element(Of XmlElement)(_node_Col, 171, 226)
                            End If

                        Loop
                    Finally
                        If TypeOf _lst_Colonnes Is IDisposable Then
                            CType(_lst_Colonnes, IDisposable).Dispose()
                        End If
                    End Try

                    ' A table with no column code produces no script and is skipped without error.
                    If Global.Proxys.Textes.f_Comparer(Of String, String)(_code_Column, String.Empty, False, 640, ChrW(&H2B6)) <> 0 Then
                        ' _type_attrib is passed as the first parameter, which fct_Script_Column
                        ' names code_schema.
                        _schema_column = fct_Script_Column(_type_attrib, _code, _code_Column)
                        If Not ExecuteScalarScript(_schema_column) Then
                            Return False
                        End If
                    End If

                ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(_node_Table, 987, ChrW(&H3BB)), _
                    claSQLReader.Ⴐ(13, 871970767, 5), False, 239, ChrW(&HD9)) = 0 Then

                    _lst_Colonnes = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(_node_Table, "j"c, ChrW(&H10)), 671, 704)
                    Try
                        Do While _lst_Colonnes.MoveNext

                            _node_Col = CType(_lst_Colonnes.Current, XmlElement)
                            _name_node = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(_node_Col, 500, ChrW(&H194))

                            If Global.Proxys.Textes.f_Comparer(Of String, String)(_name_node, claSQLReader.Ⴐ(9, 871968887, 7), False, 130, ChrW(&HB4)) = 0 Then
                                If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraAdapter.f_Sans_Blancs(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(_node_Col, 699, 754), 213, ChrW(&HB4)), _
                                    String.Empty, False, 519, ChrW(&H231)) <> 0 Then
                                    _type_attrib = claParseScript.f_Texte_Element(Of XmlElement)(_node_Col, 987, 914)
                                End If
                            ElseIf Global.Proxys.Textes.f_Comparer(Of String, String)(_name_node, My.MyApplication.Ⴀ(4, 12, 987046165, "6"c), False, 63, ChrW(9)) = 0 Then
                                ' This branch reads InnerText directly, where the first branch
                                ' goes through claParseScript.f_Texte_Element.
                                _code = _node_Col.InnerText
                            ElseIf _name_node = My.MyApplication.Ⴀ(6, 5, 987053592, ChrW(&H10)) Then
                                _code_Column = _node_Col.InnerText
                            ElseIf _name_node = My.MyApplication.Ⴀ(8, 19, 987053716, ChrW(&HF4)) Then
                                _value_script_column = _node_Col.InnerText
                            End If

                        Loop
                    Finally
                        If TypeOf _lst_Colonnes Is IDisposable Then
                            CType(_lst_Colonnes, IDisposable).Dispose()
                        End If
                    End Try

                    ' The plain <> operator treats Nothing and an empty string alike in Visual
                    ' Basic, so a missing column code also skips the script.
                    If _code_Column <> String.Empty Then
                        _schema_column = fct_Script_Column_Default(_type_attrib, _code, _code_Column, _value_script_column)
                        If Not ExecuteScalarScript(_schema_column) Then
                            Return False
                        End If
                    End If

                End If

            Loop
        Finally
            If TypeOf _lst_Tables Is IDisposable Then
                CType(_lst_Tables, IDisposable).Dispose()
            End If
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Builds a column script in three parts: an opening template formatted with the column, one of
    ''' three middle parts, and a fixed closing part.
    ''' </summary>
    Private Function fct_Script_Column(ByVal code_schema As String, ByVal code_table As String _
                        , ByVal code_column As String) As String
        Dim _script_column As String

        _script_column = String.Empty
        _script_column = claSQLReader.f_Formater(Of String, Object)(My.MyApplication.Ⴀ(7, 5, 987052692, ChrW(&HDE)), code_column, 645, ChrW(&H298))

        ' The middle part is chosen in order. The schema, table and column form is used when the
        ' schema check gives a nonzero value. Otherwise the table and column form is used when the
        ' table check does, and otherwise a form with the column alone. Only one middle part is
        ' appended.
        If claDataObjectProvider.f_Longueur_Ou_Entier(Of String)(claOraAdapter.f_Sans_Blancs(Of String)(code_schema, 558, ChrW(&H24F)), 42, 116) <> 0 Then
            _script_column = _script_column & String.Format(My.MyApplication.Ⴀ(4, 11, 987051365, ChrW(&HF9)), code_schema, code_table, code_column)
        ElseIf claDataObjectProvider.f_Longueur_Ou_Entier(Of String)(claOraAdapter.f_Sans_Blancs(Of String)(code_table, 848, ChrW(&H331)), 173, 243) <> 0 Then
            _script_column = claDataCommand.f_Concatener(Of String, String)(_script_column, _
                My.MyComputer.f_Formater(Of Object, Object, String)(My.MyApplication.Ⴀ(1, 19, 987051390, ChrW(&HEC)), code_table, code_column, 449, ChrW(&H1A3)), 925, 962)
        Else
            _script_column = claDataCommand.f_Concatener(Of String, String)(_script_column, _
                claSQLReader.f_Formater(Of String, Object)(My.MyApplication.Ⴀ(6, 30, 987051349, ChrW(&H8B)), code_column, 118, "k"c), 766, 673)
        End If

        ' The closing part is appended whichever middle part was chosen.
        _script_column = _script_column & My.MyApplication.Ⴀ(7, 7, 987052124, "B"c)

        Return _script_column
    End Function


    ''' <summary>
    ''' Same three-part shape as fct_Script_Column, but here the caller also passes _type_attrib as
    ''' code_schema.
    ''' </summary>
    Private Function fct_Script_Column_Default(ByVal code_schema As String, ByVal code_table As String _
                        , ByVal code_column As String, ByVal value_script_column As String) As String
        Dim _value_complete_script_column As String

        _value_complete_script_column = String.Empty
        _value_complete_script_column = claSQLReader.f_Formater(Of String, Object)(My.MyApplication.Ⴀ(6, 9, 987052693, ChrW(&H8F)), code_column, 25, ChrW(4))

        ' The middle part always formats all four values, with no check on which of them are
        ' blank, so a blank schema or table still goes into the text.
        _value_complete_script_column = claDataCommand.f_Concatener(Of String, String)(_value_complete_script_column, _
                        FormatOf(Of String)(claSQLReader.Ⴐ(12, 871970778, 0), New Object() {code_schema, code_table, code_column _
                                , value_script_column}, 472, 509), 370, 301)

        _value_complete_script_column = _value_complete_script_column & My.MyApplication.Ⴀ(8, 18, 987052115, ChrW(&H86))

        Return _value_complete_script_column
    End Function


    ''' <summary>
    ''' For each matching child element of the given node, walks its attribute children. An
    ''' attribute with the matching name replaces _schema with its text. After every attribute,
    ''' matching or not, the current _schema is run if it compares unequal to empty.
    ''' </summary>
    Private Function fct_Script_Schema_IX(ByVal argNodeServer As XmlElement) As Boolean

        Dim _lst_Index As IEnumerator
        Dim _node_IX As XmlElement
        Dim _lst_IX_Attributs As IEnumerator
        Dim _node_IX_Attribut As XmlElement
        Dim _name_IX As String
        Dim _schema As String

        ' _schema is set once before the loop, so its value carries across attributes and across
        ' indexes. An index with three attribute children whose first one matches runs the same
        ' script three times, and a later index without the matching attribute reruns the previous
        ' text.
        _schema = claSQLReader.Ⴐ(10, 871964954, 6)

        _lst_Index = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(argNodeServer, ChrW(8), "r"c), 10, 85)
        Try
            Do While _lst_Index.MoveNext

                _node_IX = CType(_lst_Index.Current, XmlElement)

                If Global.Proxys.Textes.f_Comparer(Of String, String)(Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(_node_IX, 485, ChrW(&H185)), _
                    My.MyApplication.Ⴀ(6, 6, 987051271, "}"c), False, 795, ChrW(&H32D)) = 0 Then

                    _lst_IX_Attributs = claOraAdapter.f_Enumerateur(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(_node_IX, ChrW(&H29C), ChrW(&H2E6)), 344, 263)
                    Try
                        Do While _lst_IX_Attributs.MoveNext

                            _node_IX_Attribut = CType(_lst_IX_Attributs.Current, XmlElement)
                            _name_IX = Global.Proxys.ElementsXml.f_Nom(Of XmlElement)(_node_IX_Attribut, 364, ChrW(&H10C))

                            If Global.Proxys.Textes.f_Comparer(Of String, String)(_name_IX, claSQLReader.Ⴐ(17, 871969795, 2), False, 135, ChrW(&HB1)) = 0 Then
                                _schema = claParseScript.f_Texte_Element(Of XmlElement)(_node_IX_Attribut, 393, 448)
                            End If

                            If Global.Proxys.Textes.f_Comparer(Of String, String)(_schema, String.Empty, False, 580, ChrW(&H272)) <> 0 Then
                                ' Returns False at the first failing script. Both Finally blocks
                                ' still dispose their enumerators on the way out.
                                If Not ExecuteScalarScript(_schema) Then
                                    Return False
                                End If
                            End If

                        Loop
                    Finally
                        If TypeOf _lst_IX_Attributs Is IDisposable Then
                            CType(_lst_IX_Attributs, IDisposable).Dispose()
                        End If
                    End Try

                End If

            Loop
        Finally
            If TypeOf _lst_Index Is IDisposable Then
                CType(_lst_Index, IDisposable).Dispose()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Lists the databases of an instance built from fixed server and instance names, using
    ''' _strUserName and _strUserPwd. It finds the next free number and returns that number appended
    ''' to a fixed prefix.
    ''' </summary>
    Private Function fct_Nom_Base_Suivante() As String

        Dim _col_base_sql As claCollectionBasesSQLSERVER
        Dim _inst_sql As claInstanceSQLSERVER
        Dim _num_bases As Integer
        Dim _nom_base As String

        _nom_base = String.Empty

        _inst_sql = New claInstanceSQLSERVER
        _num_bases = 0

        _inst_sql.NomServeur = claSQLReader.Ⴐ(19, 871969806, 2)
        _inst_sql.NomInstance = claSQLReader.Ⴐ(21, 871967056, 6)
        _col_base_sql = New claCollectionBasesSQLSERVER _
            (_inst_sql, claSQLReader.Ⴐ(27, 871969818, 2), _strUserName, _strUserPwd)

        ' The loop keeps each Numero_Base that is at most one more than the last kept number and
        ' stops at the first gap. With numbers 1, 2, 4 it keeps 1 and then 2, stops at 4 since 4 >
        ' 3, and the result uses 3. ListeBases is taken in the order given and is not sorted, so
        ' numbers out of order can stop the loop early.
        For Each _bases_sql As claBaseSQLSERVER In _col_base_sql.ListeBases
            If _bases_sql.Numero_Base <= _num_bases + 1 Then
                _num_bases = _bases_sql.Numero_Base
            Else
                Exit For
            End If
        Next

        ' With no databases, or none numbered 1 or lower, _num_bases is still 0 here and the
        ' result uses 1.
        _num_bases += 1
        _nom_base = claDataCommand.f_Concatener(Of String, String) _
                        (claSQLReader.Ⴐ(21, 871969820, 4), _num_bases.ToString, 428, 499)

        Return _nom_base
    End Function

End Class
