' Runs SQL script commands through providers built on the shared _oDataConnection, and reads a
' repertoire base value from a query on a caller's connection. The execute helpers each create a
' fresh command, append the script to _strJournal first, and then record the outcome in the shared
' fields _strLastError, _strJournal, _strJournalWarning and _nbWarnings. Callers read these fields
' after a helper returns. A small XML helper looks up a log node's child by name.
Imports System.Data.OracleClient
Imports System.Xml
Imports System.Runtime.InteropServices

Partial Public MustInherit Class claDataScript

    Private aa As Integer
    Private ab As List(Of String)

#Region " DetermineRepertoireBase "

    ''' <summary>
    ''' Joins nine pieces in a fixed order: a stored fragment, the where clause, a fragment, the
    ''' order clause, a fragment, the user name, a fragment, the password and a closing fragment. An
    ''' empty _strUserName makes it fill both the user name and the password from stored values
    ''' first, so later calls reuse them.
    ''' </summary>
    <ComVisible(False)>
    Private Function BuildRepertoireQuery(ByVal p_strClauseWhere As String, ByVal p_strClauseOrder As String) As String
        Dim v_List(8) As String

        If _strUserName = String.Empty Then
            _strUserName = claSQLReader.Ⴐ(10, 871969823, 7)
            _strUserPwd = claSQLReader.Ⴐ(2, 871966886, 7)
        End If
        v_List(0) = My.MyApplication.Ⴀ(6, 30, 987046712, "~"c)
        v_List(1) = p_strClauseWhere
        v_List(2) = claSQLReader.Ⴐ(21, 871969834, 3)
        v_List(3) = p_strClauseOrder
        v_List(4) = My.MyApplication.Ⴀ(1, 30, 987051317, "ñ"c)
        v_List(5) = _strUserName
        v_List(6) = claSQLReader.Ⴐ(16, 871966922, 7)
        v_List(7) = _strUserPwd
        v_List(8) = claSQLReader.Ⴐ(7, 871966930, 8)
        Return String.Concat(v_List)
    End Function

    ''' <summary>
    ''' Gives True only when a non-empty base was extracted. The ByRef result is cleared first, so a
    ''' False return from no rows or a missing separator leaves it empty. Any exception is caught
    ''' and turned into False after closing the reader, if one was assigned.
    ''' </summary>
    Public Function DetermineRepertoireBase(ByVal p_oConnect As claDataConnection, ByRef p_RepertoireBase As String) As Boolean

        Dim v_oProvider As New claDataObjectProvider(p_oConnect)
        Dim v_oCommand As Object = v_oProvider.NewDataCommand
        Dim v_oReader As Object
        Dim v_oReaderEffective As claDataReader
        Dim v_exception As Exception
        Dim v_Extended As String

        Try
            p_RepertoireBase = String.Empty

            ' This preparatory non-query runs before the reader opens, and its return value is
            ' ignored.
            CType(v_oCommand, claDataCommand).CommandText = My.MyApplication.Ⴀ(0, 7, 987051304, "§"c)
            CType(v_oCommand, claDataCommand).ExecuteNonQuery()

            v_oReader = v_oProvider.NewDataReader

            CType(v_oReader, claDataReader).CommandText = claSQLReader.Ⴐ(10, 871969847, 1)

            ''OpenReadCommand
            If Not CType(v_oReader, claDataReader).ExecuteReader Then
                Return False
            End If

            If Not TypeOf (v_oReader) Is claDataReader Then
                Throw New System.Exception(My.MyApplication.Ⴀ(2, 11, 987051487, "»"c))
            End If

            v_oReaderEffective = v_oReader

            ''HasRow
            If v_oReaderEffective.HasRows Then

                ' Only the first row is read, and the base comes from its column at index 2.
                If v_oReaderEffective.Read Then
                    v_Extended = v_oReaderEffective.GetString(2)
                    ' The result keeps the text up to and including the first separator: "ab;cd"
                    ' gives IndexOf 2, so Substring(0, 3) is "ab;". With no separator IndexOf is
                    ' -1, the length becomes 0 and the result is empty.
                    p_RepertoireBase = v_Extended.Substring(0, v_Extended.IndexOf(My.MyApplication.Ⴀ(3, 12, 987049377, ";"c)) + 1)

                    ' An extracted value equal to one stored constant is swapped for another
                    ' stored value.
                    If p_RepertoireBase = My.MyApplication.Ⴀ(6, 7, 987049380, "0"c) Then
                        p_RepertoireBase = claSQLReader.Ⴐ(12, 871964948, 8)
                    End If
                End If
            End If

            v_oReaderEffective.Close()
            v_oReaderEffective = Nothing

            If p_RepertoireBase = String.Empty Then
                Return False
            End If

            Return True

        Catch v_exception
            ' The reader variable is still Nothing if the exception came before it was assigned,
            ' so it is closed only when set.
            If v_oReaderEffective IsNot Nothing Then
                v_oReaderEffective.Close()
                v_oReaderEffective = Nothing
            End If
            DetermineRepertoireBase = False
        End Try


    End Function

#End Region


    ''' <summary>
    ''' Runs every command in _lstScript in order, each on a new command object. The first failure
    ''' throws an exception whose message includes the failing command text and the command's
    ''' ErrorMsg. Commands already run are left applied, and an empty list returns True.
    ''' </summary>
    Private Function ExecuteCommandList() As Boolean

        Dim v_oProvider As New claDataObjectProvider(_oDataConnection)
        Dim v_oCommand As Object
        ' This initial value is replaced by the loop variable before any use.
        Dim v_Command As String = claSQLReader.Ⴐ(19, 871964958, 2)

        For Each v_Command In _lstScript

            v_oCommand = v_oProvider.NewDataCommand()
            CType(v_oCommand, claDataCommand).CommandText = v_Command

            If CType(v_oCommand, claDataCommand).ExecuteNonQuery Then
                Continue For
            End If

            Dim v_Warning(5) As String

            v_Warning(0) = claSQLReader.Ⴐ(21, 871969868, 6)
            v_Warning(1) = v_Command
            v_Warning(2) = My.MyApplication.Ⴀ(4, 25, 987051459, "Û"c)
            v_Warning(3) = claOraCommand.Ⴃ(684, "ʽ"c)
            v_Warning(4) = My.MyApplication.Ⴀ(5, 7, 987051515, ChrW(1))
            v_Warning(5) = CType(v_oCommand, claDataCommand).ErrorMsg
            Throw New Exception(claParseScript.f_Concatener(v_Warning, 183, ChrW(&HAD)))

        Next

        Return True

    End Function

    ''' <summary>
    ''' A failed ExecuteScalar or an exception sets _strLastError to the message plus the script and
    ''' returns False. A Nothing result returns False with no log entry. A result equal to -1 after
    ''' claSQLFillAdapter.f_Entier is logged as a warning, but the method still returns True.
    ''' </summary>
    Private Function ExecuteScalarScript(ByVal p_strScript As String) As Boolean

        Dim v_oProvider As New claDataObjectProvider(_oDataConnection)
        Dim v_oCommand As claDataCommand
        Dim p_lngRowCount As Integer, v_exception As Exception

        p_lngRowCount = 0
        _strJournal &= p_strScript & claSQLReader.Ⴐ(1, 871967915, 0)

        v_oCommand = v_oProvider.NewDataCommand
        Try

            v_oCommand.CommandText = (p_strScript)

            If Not v_oCommand.ExecuteScalar Then
                _strLastError = v_oCommand.ErrorMsg & claSQLReader.Ⴐ(12, 871967914, 1) & p_strScript
                _strJournal &= v_oCommand.ErrorMsg & claSQLReader.Ⴐ(20, 871967912, 3)
                Return False
            End If

            If v_oCommand.Result Is Nothing Then
                Return False
            ElseIf claSQLFillAdapter.f_Entier(v_oCommand.Result, 454, "Ƈ"c) = -1 Then

                _strJournal &= My.MyApplication.Ⴀ(4, 9, 987051501, "©"c)
                _strJournalWarning &= p_strScript & claSQLReader.Ⴐ(20, 871967917, 6)
                _strJournalWarning &= My.MyApplication.Ⴀ(4, 19, 987051501, "ÿ"c)

                _nbWarnings += 1
            End If

        Catch v_exception


            _strLastError = claCollectionBasesSQLSERVER.f_Message_Erreur(v_exception, 612, "ɪ"c) & claSQLReader.Ⴐ(3, 871967907, 8) & p_strScript

            _strJournal &= v_exception.Message & claSQLReader.Ⴐ(10, 871967917, 6)
            Return (False)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns True only when ExecuteNonQuery succeeds and RowCount is non-zero. A failed execution
    ''' and an update touching 0 rows are handled the same way: a warning is logged, _nbWarnings
    ''' grows by one, False is returned and _strLastError is left unset. Only exceptions set
    ''' _strLastError.
    ''' </summary>
    Private Function ExecuteNonQueryScript(ByVal p_strScript As String) As Boolean

        Dim v_oProvider As New claDataObjectProvider(_oDataConnection)
        Dim v_oCommand As Object
        Dim p_lngRowCount As Integer, v_exception As Exception

        p_lngRowCount = 0
        _strJournal &= p_strScript & claSQLReader.Ⴐ(23, 871967917, 6)
        v_oCommand = v_oProvider.NewDataCommand
        Try

            CType(v_oCommand, claDataCommand).CommandText = (p_strScript)

            If CType(v_oCommand, claDataCommand).ExecuteNonQuery Then
                If CType(v_oCommand, claDataCommand).RowCount <> 0 Then
                    Return True
                End If
            End If

            _strJournal &= My.MyApplication.Ⴀ(0, 15, 987051497, "+"c)

            _strJournalWarning &= p_strScript & claSQLReader.Ⴐ(21, 871967918, 5)
            _strJournalWarning &= My.MyApplication.Ⴀ(2, 25, 987051499, "L"c)

            _nbWarnings += 1
            Return False

        Catch v_exception

            _strLastError = claCollectionBasesSQLSERVER.f_Message_Erreur(v_exception, 772, ChrW(&H30A)) & claSQLReader.Ⴐ(7, 871967917, 6) & p_strScript

            _strJournal &= v_exception.Message & claSQLReader.Ⴐ(2, 871967912, 3)

            Return (False)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' On success p_strResult receives the command's Result converted by claParseScript.f_Texte.
    ''' When the f_Non/f_Booleen test on the scalar's return is true, a warning is logged instead.
    ''' Execution then reaches the final return, giving True with p_strResult left as the caller
    ''' passed it.
    ''' </summary>
    Private Function ExecuteScalarScriptResult(ByVal p_strScript As String, ByRef p_strResult As String) As Boolean

        Dim v_oProvider As New claDataObjectProvider(_oDataConnection)
        Dim v_oCommand As Object
        Dim v_Result

        _strJournal &= p_strScript & claSQLReader.Ⴐ(10, 871967916, 7)
        v_oCommand = v_oProvider.NewDataCommand

        Try

            CType(v_oCommand, claDataCommand).CommandText = p_strScript
            ' v_Result holds what ExecuteScalar returns, and the test below examines it. The text
            ' handed back comes from the Result property instead.
            v_Result = CType(v_oCommand, claDataCommand).ExecuteScalar

            If claDataConnection.f_Booleen(claCollectionBasesSQLSERVER.f_Non(v_Result, 638, 566), 783, 827) Then
                _strJournal &= My.MyApplication.Ⴀ(1, 9, 987051445, "2"c)
                _strJournalWarning &= p_strScript & claSQLReader.Ⴐ(23, 871967915, 0)
                _strJournalWarning &= My.MyApplication.Ⴀ(4, 3, 987051440, "¹"c)

                _nbWarnings += 1
            Else
                p_strResult = claParseScript.f_Texte(CType(v_oCommand, claDataCommand).Result, 1001, "Ϡ"c)
                Return True
            End If

        Catch v_exception As Exception

            _strLastError = claCollectionBasesSQLSERVER.f_Message_Erreur(v_exception, 976, "Ϟ"c) & claSQLReader.Ⴐ(31, 871967918, 5) & p_strScript

            _strJournal &= v_exception.Message & claSQLReader.Ⴐ(28, 871967914, 1)

            Return False

        End Try

        Return True


    End Function


#Region " Log "

#Region " AppendLogGeneric "

    ''' <summary>
    ''' Gives the first child of p_oLogNode whose name, read through claOraReader.f_Nom_Noeud,
    ''' exactly equals p_strName, or Nothing when the node is Nothing or no child matches. A
    ''' matching child must be an element, otherwise the CType to XmlElement throws.
    ''' </summary>
    Private Function RechercheNoeud(ByVal p_oLogNode As XmlNode, ByVal p_strName As String) As XmlNode
        Dim v_oNewNode As XmlLinkedNode
        Dim v_nodeList As XmlNodeList

        If p_oLogNode Is Nothing Then
            Return Nothing
        End If

        v_oNewNode = Nothing
        v_nodeList = claOraReader.f_Noeuds_Enfants(p_oLogNode, "O"c, "5"c)

        For Each oNode As XmlNode In v_nodeList
            ''Find If the Node Exist
            If claOraReader.f_Nom_Noeud(oNode, "˳"c, 704) = p_strName Then
                v_oNewNode = CType(oNode, XmlElement)
                Exit For
            End If
        Next oNode

        Return CType(v_oNewNode, XmlElement)

    End Function
#End Region

#End Region

End Class
