' Builds SQL insert and update scripts from an XML description and runs them one at a time. Each
' child of the given element whose name matches the class tag is read by child tag name into local
' strings, most passed through ParseScript.ReplaceString and a few taken as raw InnerText. The
' strings are then filled into an SQL template held in My.Settings and run with
' ExecuteScalarScript. The first failed run ends processing with False.
Imports System.Xml
Imports CalreVo.Data.ScriptOperator
Imports CalreVo.Data.EventCla
Imports stInformation = CalreVo.Data.stInformationScript
Imports CalreVo.Data.claCryptography

Partial Public MustInherit Class claDataScript

    Private _Instruccion As String

#Region "Class Script Iserte"
    ''' <summary>
    ''' Locals are declared outside the loop, so a class element lacking a tag reuses the value read
    ''' from the previous class element. Every child of tblElement and of each class element must be
    ''' an XmlElement, or the For Each cast throws.
    ''' </summary>
    Private Function CreateScriptInsert(ByVal tblElement As XmlElement) As Boolean
        Dim Campos As String = String.Empty
        Dim WhereValores As String = String.Empty
        ' Default value list, made from the initial and terminating characters plus
        ' ParameterString; it is replaced only when the list-values tag holds non-blank text.
        Dim ListaValores As String = CommandCharacteristicSQLSERVER.InitialCharacter & CommandCharacteristicSQLSERVER.TerminateCharacter & stInformation.ParameterString
        Dim ScriptInsert As String = String.Empty
        Dim Tabla As String = String.Empty
        Dim Valores As String = String.Empty
        Dim WhereCampos As String = String.Empty
        Dim CamposClave As String = String.Empty
        For Each iElement As XmlElement In tblElement.ChildNodes
            ' Children with any other name are skipped without error.
            If iElement.Name = My.Settings.tagClase Then
                For Each tblElement3 As XmlElement In iElement.ChildNodes
                    Select Case tblElement3.Name
                        Case My.Settings.tagConexion
                            WhereValores = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagTable
                            Tabla = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagListValues
                            ' Blank or whitespace-only text keeps the default list instead of an
                            ' empty one.
                            If ParseScript.ReplaceString(tblElement3).Trim() <> String.Empty Then
                                ListaValores = ParseScript.ReplaceString(tblElement3)
                            End If
                        Case My.Settings.tagColumna
                            Campos = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagWhere
                            WhereCampos = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagKeyFields
                            CamposClave = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagCountFields
                            ' The count-fields text is taken raw as InnerText, without
                            ' ReplaceString substitution.
                            Valores = tblElement3.InnerText
                    End Select
                Next
                ' A class element with empty connection text produces no script, and the loop
                ' moves on to the next one.
                If WhereValores <> String.Empty Then
                    ScriptInsert = SintaxScriptInsert(ListaValores, Tabla, WhereValores, CamposClave, Campos, WhereCampos, Valores)
                    If Not ExecuteScalarScript(ScriptInsert) Then
                        Return False
                    End If
                End If
            End If
        Next
        Return True
    End Function

    Private Function SintaxScriptInsert(ByVal ListaValores As String, ByVal Tabla As String, ByVal WhereValores As String, ByVal CamposClave As String, ByVal Campos As String, ByVal WhereCampos As String, ByVal Valores As String) As String
        Dim LocalSQL As String = String.Empty
        ' Arguments go in a different order from the parameters. The INSERCION placeholders are
        ' {0} value list, {1} table, {2} connection, {3} key fields, {4} count text, {5} columns
        ' and {6} where fields.
        LocalSQL = String.Format(My.Settings.INSERCION, ListaValores, Tabla, WhereValores, CamposClave, Valores, Campos, WhereCampos)

        Return LocalSQL
    End Function

#End Region 'Class Script Iserte

#Region "Class Script Update"

    ''' <summary>
    ''' Same walk as CreateScriptInsert: values carry across class elements, and processing stops
    ''' with False at the first failed execution.
    ''' </summary>
    Private Function CreateScriptUpdate(ByVal tblElement As XmlElement) As Boolean
        Dim WhereValores As String = String.Empty
        Dim Tabla As String = String.Empty
        Dim WhereCampos As String = String.Empty
        ' Default update list from settings, replaced only by non-blank list-update text.
        Dim ListaValores As String = My.Settings.LISTAACTUALIZACION
        Dim SetCampos As String = String.Empty
        Dim SetValores As String = String.Empty
        Dim Condicion As String = String.Empty
        Dim ScriptUpdate As String = String.Empty

        For Each iElement As XmlElement In tblElement.ChildNodes
            If iElement.Name = My.Settings.tagClase Then
                For Each tblElement3 As XmlElement In iElement.ChildNodes
                    Select Case tblElement3.Name
                        Case My.Settings.tagConexion
                            WhereValores = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagTable
                            Tabla = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagWhere
                            WhereCampos = ParseScript.ReplaceString(tblElement3)
                        Case My.Settings.tagListUpdate
                            If ParseScript.ReplaceString(tblElement3).Trim() <> String.Empty Then
                                ListaValores = ParseScript.ReplaceString(tblElement3)
                            End If
                        Case My.Settings.tagSetFields
                            If ParseScript.ReplaceString(tblElement3).Trim() <> String.Empty Then
                                SetCampos = ParseScript.ReplaceString(tblElement3)
                            End If
                        Case My.Settings.tagSetValues
                            ' The test uses the ReplaceString result, but the stored value is the
                            ' raw InnerText.
                            If ParseScript.ReplaceString(tblElement3).Trim() <> String.Empty Then
                                SetValores = tblElement3.InnerText
                            End If
                        Case My.Settings.tagCondicion
                            ' Raw condition text. In SintaxScriptUpdate it decides which update
                            ' template is used.
                            Condicion = tblElement3.InnerText
                    End Select
                Next
                If WhereValores <> String.Empty Then
                    ScriptUpdate = SintaxScriptUpdate(WhereValores, Tabla, WhereCampos, Condicion, ListaValores, SetCampos, SetValores)
                    If Not ExecuteScalarScript(ScriptUpdate) Then
                        Return False
                    End If
                End If
            End If
        Next
        Return True
    End Function

    Private Function SintaxScriptUpdate(ByVal WhereValores As String, ByVal Tabla As String, ByVal WhereCampos As String, ByVal Condicion As String, ByVal ListaValores As String, ByVal SetCampos As String, ByVal SetValores As String) As String
        Dim localSQL As String
        Dim Sintaxis As String
        ' A condition of "  " trims to length 0, so the template without a condition is chosen.
        If Condicion.Trim().Length > 0 Then
            Sintaxis = My.Settings.ACTUALIZACION
        Else
            Sintaxis = My.Settings.ACTUALIZACIONSINCONDICION
        End If
        ' Either template receives the same terminating fragment before formatting.
        Sintaxis = Sintaxis & My.Settings.TERMINACIONACTUALIZACION
        ' Placeholders map {0} connection, {1} table, {2} where fields, {3} condition, {4} update
        ' list, {5} set fields and {6} set values.
        localSQL = String.Format(Sintaxis, WhereValores, Tabla, WhereCampos, Condicion, ListaValores, SetCampos, SetValores)

        Return localSQL

    End Function
#End Region 'Class Script Update

End Class
