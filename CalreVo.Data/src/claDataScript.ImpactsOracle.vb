Imports System.Data, System.Data.OracleClient, System.Xml

Partial Public MustInherit Class claDataScript

    ''' <summary>
    ''' Each child named "Impacto" becomes one generated statement, run through ExecuteScalarScript
    ''' in document order. The first failure returns False, and statements already run stay applied.
    ''' If no child has that name, the result is True.
    ''' </summary>
    Private Function ParseItemScriptOracleTable(ByVal p_oElement As System.Xml.XmlElement) As Boolean

        Dim EsquemaNombre As String
        Dim TablaNombre As String
        Dim strTableQuery As String
        Dim NombreMostrado As String
        Dim sValor As String
        Dim strSentencia As String
        Dim Ejemplo As String
        Dim strSentenciaFinal As String

        Dim ScriptTabla As System.Xml.XmlElement
        Dim Link As System.Xml.XmlElement
        Dim Variable As String

        ' These locals are set once, before the loop, and are not reset for each Impacto. A later
        ' Impacto that leaves out a child reuses the value read from an earlier one.
        EsquemaNombre = System.String.Empty
        TablaNombre = System.String.Empty
        strTableQuery = System.String.Empty
        ' This default display name is kept unless an Impacto gives a non-blank NombreMostrado.
        NombreMostrado = claSQLReader.Ⴐ(14, 871968879, 5)
        sValor = System.String.Empty
        strSentencia = System.String.Empty
        Ejemplo = System.String.Empty
        strSentenciaFinal = System.String.Empty

        ' The loop variable is typed XmlElement, so each child must be an element. A comment or
        ' text node fails the cast with InvalidCastException.
        For Each ScriptTabla In p_oElement.ChildNodes
            If ScriptTabla.Name = "Impacto" Then

                'Comparar por campo o etiqueta
                For Each Link In ScriptTabla.ChildNodes

                    Variable = Link.Name

                    If Variable = "Esquema" Then

                        EsquemaNombre = Link.InnerText

                    ElseIf Variable = "Tabla" Then

                        TablaNombre = Link.InnerText

                    ElseIf Variable = claSQLReader.Ⴐ(2, 871968947, 0) Then

                        strTableQuery = Link.InnerText

                    ElseIf Variable = "NombreMostrado" Then

                        ' Blank or whitespace-only text keeps the previous value. Esquema, Tabla
                        ' and the query instead take the text as it is, even when it is empty.
                        If Link.InnerText.Trim() <> String.Empty Then
                            NombreMostrado = Link.InnerText
                        End If

                    ElseIf Variable = "Signo" Then

                        If Link.InnerText.Trim() <> String.Empty Then
                            sValor = Link.InnerText
                        End If

                    ElseIf Variable = My.MyApplication.Ⴀ(2, 23, 987053726, ChrW(138)) Then

                        If Link.InnerText.Trim() <> String.Empty Then
                            strSentencia = Link.InnerText
                        End If

                    ElseIf Variable = claSQLReader.Ⴐ(0, 871968803, 4) Then

                        Ejemplo = Link.InnerText

                    End If
                Next

                ' This check runs after all children are read, so their order does not matter.
                ' Only an empty schema stops the step: text made of spaces passes.
                If EsquemaNombre = String.Empty Then
                    Return False
                End If

                strSentenciaFinal = Build_Function_CheckAndInsert(EsquemaNombre, TablaNombre, strTableQuery, Ejemplo, NombreMostrado, sValor, strSentencia)

                ' ExecuteScalarScript journals the statement first and returns False on a failed
                ' run or a Nothing result. A -1 result only adds a warning, and the loop goes on.
                If Not ExecuteScalarScript(strSentenciaFinal) Then
                    Return False
                End If

            End If
        Next

        Return True

    End Function


    ''' <summary>
    ''' This follows the same pattern as ParseItemScriptOracleTable for consistency checks. Each
    ''' matching child yields one statement from Build_Function_CheckConsistence, and the statements
    ''' run in order, with the first failure stopping the step.
    ''' </summary>
    Private Function ParseItemScriptOracleSentenceConsistency(ByVal p_oElement As System.Xml.XmlElement) As Boolean

        Dim ScriptTabla As System.Xml.XmlElement
        Dim ScriptCampo As System.Xml.XmlElement

        Dim strVariable As String
        Dim strCampo As String
        Dim strValor As String
        Dim strFuncion As String
        Dim strCondicion As String
        Dim strError As String
        Dim strSentencia As String
        Dim strResultado As String

        strCampo = System.String.Empty
        ' This default statement text is replaced only by a non-blank child. Like the other
        ' locals, it carries over between matching elements.
        strSentencia = claSQLReader.Ⴐ(23, 871968866, 8)
        strFuncion = System.String.Empty
        strError = System.String.Empty
        strValor = System.String.Empty
        strCondicion = System.String.Empty
        strResultado = System.String.Empty

        'Para cada tabla
        For Each ScriptTabla In p_oElement.ChildNodes
            If ScriptTabla.Name = My.MyApplication.Ⴀ(2, 16, 987052403, ChrW(190)) Then

                For Each ScriptCampo In ScriptTabla.ChildNodes

                    strVariable = ScriptCampo.Name

                    ' strCampo receives the schema and strValor the table, which is the order
                    ' Build_Function_CheckConsistence takes for its first two arguments.
                    If strVariable = "Esquema" Then

                        strCampo = ScriptCampo.InnerText

                    ElseIf strVariable = "Tabla" Then

                        strValor = ScriptCampo.InnerText

                    ElseIf strVariable = claSQLReader.Ⴐ(10, 871969081, 1) Then

                        strCondicion = ScriptCampo.InnerText

                    ElseIf strVariable = "Funcion" Then

                        strFuncion = ScriptCampo.InnerText

                    ElseIf strVariable = claSQLReader.Ⴐ(27, 871969101, 1) Then

                        strError = ScriptCampo.InnerText

                    ElseIf strVariable = claSQLReader.Ⴐ(31, 871968885, 5) Then

                        If ScriptCampo.InnerText.Trim() <> String.Empty Then
                            strSentencia = ScriptCampo.InnerText
                        End If

                    End If
                Next

                ' Only an empty schema fails here, and the elements handled before it have already
                ' run.
                If strCampo = System.String.Empty Then
                    Return False
                End If

                strResultado = Build_Function_CheckConsistence(strCampo, strValor, strFuncion, strCondicion, strError, strSentencia)

                If Not ExecuteScalarScript(strResultado) Then
                    Return False
                End If

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' The template is built in two passes. The first piece is formatted with the schema alone. The
    ''' two appended pieces then join it, and the whole is formatted again with six arguments, from
    ''' {0} schema to {5} statement.
    ''' </summary>
    Private Function Build_Function_CheckConsistence(ByVal Esquema As String, ByVal Tabla As String, ByVal Funcion As String, ByVal Condicion As String, ByVal MensajeError As String, ByVal Sentencia As String) As String

        Dim strSentencia As String

        ' This first piece goes through String.Format twice, so a placeholder meant for the second
        ' pass must appear with doubled braces here. A schema containing a brace makes the second
        ' Format throw FormatException.
        strSentencia = String.Format(My.MyApplication.Ⴀ(2, 2, 987052293, ChrW(139)), Esquema)
        strSentencia = strSentencia & My.MyApplication.Ⴀ(1, 12, 987052530, "N"c)
        strSentencia = strSentencia & My.MyApplication.Ⴀ(7, 25, 987052124, ChrW(234))

        Return String.Format(strSentencia, Esquema, Tabla, Funcion, Condicion, MensajeError, Sentencia)

    End Function

End Class
