Imports System.Globalization

#Region "Enumérations"

''' <summary>Type of the column a filter text applies to.</summary>
Public Enum eFilterTextBoxColumnType
    ColumnString = 0
    ColumnNbr = 1
    ColumnInteger = 2
    ColumnBoolean = 3
    ColumnDate = 4
    ColumnTime = 5
    ColumnId = 6
End Enum

''' <summary>Syntax of the filter built: DataView row filter, or SQL WHERE clause.</summary>
Public Enum eFilterTextBoxEngine
    EngineDataView = 0
    EngineSQL = 1
End Enum

#End Region

''' <summary>
''' Turns what the user typed in a filter box into a filter expression on one column.
''' The text may start with an operator (=, &lt;&gt;, !=, &lt;, &gt;, &lt;=, &gt;=); values separated
''' by ";" give an IN list. A text without operator matches the beginning of the column (LIKE) unless
''' the equal operator is the default; * and % are wildcards. Numbers accept "," or "." as decimal
''' separator; dates are read as dd/MM/yyyy [HH:mm], a date alone matching the whole day; times as
''' hh:mm (minutes) or a number; booleans as oui/non, o/n, 1/0, x, vrai/faux, true/false.
''' </summary>
Friend Class VSFiltreExpression

    ''' <summary>
    ''' Two-character operators come before their one-character prefixes, because the loop takes the
    ''' first match: "&lt;=5" must give "&lt;=" and "5", not "&lt;" and "=5".
    ''' </summary>
    Private Shared ReadOnly _astrOperateurs() As String = {"<>", "!=", "<=", ">=", "=", "<", ">"}
    ''' <summary>
    ''' The formats put the day first, or use ISO year-month-day; d, M and H take one or two digits,
    ''' so both "5/3/24" and "05/03/2024 14:30" are accepted.
    ''' </summary>
    Private Shared ReadOnly _astrFormatsDate() As String = {"d/M/yyyy", "d/M/yy", "d/M/yyyy H:mm", "d/M/yyyy H:mm:ss", "d/M/yy H:mm", "yyyy-M-d", "yyyy-M-d H:mm", "yyyy-M-d H:mm:ss"}

    ''' <summary>
    ''' Builds the filter of p_strTexte on the column p_strColonne. Returns False, with an empty
    ''' filter, when the text cannot be read for the column type; an empty text gives an empty
    ''' filter.
    ''' </summary>
    Public Shared Function f_Construire(ByVal p_strColonne As String, ByVal p_eType As eFilterTextBoxColumnType, ByVal p_strTexte As String, ByVal p_eMoteur As eFilterTextBoxEngine, ByVal p_blnEgalParDefaut As Boolean, ByVal p_strFormatDateSQL As String, ByRef p_strFiltre As String) As Boolean
        p_strFiltre = String.Empty
        ' Nothing is treated like an empty text, so the caller always gets True and an empty
        ' filter in that case.
        Dim strTexte As String = If(p_strTexte, String.Empty).Trim
        If strTexte.Length = 0 Then Return True

        Dim strOperateur As String = String.Empty
        For Each strCandidat As String In _astrOperateurs
            If strTexte.StartsWith(strCandidat) Then
                strOperateur = strCandidat
                ' The operator is cut off and the rest trimmed, so "> 10" and ">10" give the same
                ' value text.
                strTexte = strTexte.Substring(strCandidat.Length).Trim
                Exit For
            End If
        Next
        ' "!=" becomes "<>" so that the later checks and the NOT IN choice only need to compare
        ' with "<>".
        If strOperateur = "!=" Then strOperateur = "<>"
        ' An operator typed with no value after it, such as "<=", cannot be read.
        If strTexte.Length = 0 Then Return False

        ' The DataView syntax needs brackets around the column name, in case it holds spaces or
        ' reserved words. The SQL name is used as given.
        Dim strColonne As String = If(p_eMoteur = eFilterTextBoxEngine.EngineSQL, p_strColonne, "[" & p_strColonne & "]")
        Dim astrValeurs() As String = strTexte.Split(";"c)
        If astrValeurs.Length > 1 Then
            ' A list can only be tested for equality or inequality; "<1;2" is refused.
            If strOperateur.Length > 0 AndAlso strOperateur <> "=" AndAlso strOperateur <> "<>" Then Return False
            Dim lstLitteraux As New List(Of String)
            For Each strValeur As String In astrValeurs
                ' Empty items are skipped: "1;;2" gives IN (1, 2). "; ;" leaves the list empty and
                ' is refused by the Count check below.
                If strValeur.Trim.Length = 0 Then Continue For
                Dim strLitteral As String = f_Litteral(p_eType, strValeur.Trim, p_eMoteur, p_strFormatDateSQL)
                ' One unreadable item makes the whole filter fail, rather than dropping that item.
                If strLitteral Is Nothing Then Return False
                lstLitteraux.Add(strLitteral)
            Next
            If lstLitteraux.Count = 0 Then Return False
            ' For example "<>1;2" on an integer column gives "[col] NOT IN (1, 2)". No operator,
            ' or "=", gives IN.
            p_strFiltre = strColonne & If(strOperateur = "<>", " NOT IN (", " IN (") & String.Join(", ", lstLitteraux.ToArray) & ")"
            Return True
        End If

        Select Case p_eType
            Case eFilterTextBoxColumnType.ColumnString
                If strOperateur.Length = 0 Then
                    ' A text without operator uses equality only when this default is on and the
                    ' text has no wildcard. "ab*" still falls through to LIKE.
                    If p_blnEgalParDefaut AndAlso strTexte.IndexOfAny(New Char() {"*"c, "%"c}) < 0 Then
                        strOperateur = "="
                    Else
                        Dim strJoker As String = If(p_eMoteur = eFilterTextBoxEngine.EngineSQL, "%", "*")
                        ' Quotes are doubled before the literal is built, and both wildcard signs
                        ' become the engine's own: on SQL, "a*b" becomes "a%b".
                        Dim strMotif As String = strTexte.Replace("'", "''").Replace("*", strJoker).Replace("%", strJoker)
                        ' A wildcard is always added at the end, which makes a plain text a prefix
                        ' match: "dup" becomes LIKE 'dup*'.
                        If Not strMotif.EndsWith(strJoker) Then strMotif &= strJoker
                        p_strFiltre = strColonne & " LIKE '" & strMotif & "'"
                        Return True
                    End If
                End If
                ' Any explicit operator on text, "<" included, compares with a quoted literal
                ' built by f_Litteral.
                p_strFiltre = strColonne & " " & strOperateur & " " & f_Litteral(p_eType, strTexte, p_eMoteur, p_strFormatDateSQL)
                Return True

            Case eFilterTextBoxColumnType.ColumnDate
                Dim dteValeur As Date
                Dim blnAvecHeure As Boolean
                If Not f_Lire_Date(strTexte, dteValeur, blnAvecHeure) Then Return False
                ' A text with a time is compared exactly; with no operator, "=" is used.
                If blnAvecHeure Then
                    p_strFiltre = strColonne & " " & If(strOperateur.Length = 0, "=", strOperateur) & " " & f_Date(dteValeur, p_eMoteur, p_strFormatDateSQL)
                    Return True
                End If
                ' A date alone stands for the range from its midnight to the next day's midnight.
                ' Each operator below is rewritten on these two limits.
                Dim strDebut As String = f_Date(dteValeur.Date, p_eMoteur, p_strFormatDateSQL)
                Dim strFin As String = f_Date(dteValeur.Date.AddDays(1), p_eMoteur, p_strFormatDateSQL)
                Select Case strOperateur
                    Case "", "="
                        ' "=D" keeps every time of day D: col >= D 00:00 AND col < D+1 00:00.
                        p_strFiltre = "(" & strColonne & " >= " & strDebut & " AND " & strColonne & " < " & strFin & ")"
                    Case "<>"
                        p_strFiltre = "(" & strColonne & " < " & strDebut & " OR " & strColonne & " >= " & strFin & ")"
                    Case "<", ">="
                        p_strFiltre = strColonne & " " & strOperateur & " " & strDebut
                    Case "<="
                        ' "<=D" includes all of day D, hence strictly before the next midnight.
                        p_strFiltre = strColonne & " < " & strFin
                    Case ">"
                        ' ">D" excludes all of day D, so it starts at the next midnight.
                        p_strFiltre = strColonne & " >= " & strFin
                End Select
                Return True

            Case Else
                Dim strLitteral As String = f_Litteral(p_eType, strTexte, p_eMoteur, p_strFormatDateSQL)
                If strLitteral Is Nothing Then Return False
                ' A boolean only accepts "=" or "<>". It is tested after the value is parsed, so
                ' both an unreadable value and a bad operator give False.
                If p_eType = eFilterTextBoxColumnType.ColumnBoolean AndAlso strOperateur.Length > 0 AndAlso strOperateur <> "=" AndAlso strOperateur <> "<>" Then Return False
                p_strFiltre = strColonne & " " & If(strOperateur.Length = 0, "=", strOperateur) & " " & strLitteral
                Return True
        End Select
    End Function

    ''' <summary>The value written in the filter syntax, Nothing when it cannot be read.</summary>
    Private Shared Function f_Litteral(ByVal p_eType As eFilterTextBoxColumnType, ByVal p_strValeur As String, ByVal p_eMoteur As eFilterTextBoxEngine, ByVal p_strFormatDateSQL As String) As String
        Select Case p_eType
            Case eFilterTextBoxColumnType.ColumnNbr
                Dim dblValeur As Double
                ' The comma is turned into a point before an invariant parse, so "3,5" and "3.5"
                ' both give 3.5. A text that uses both signs, such as "1,234.5", becomes "1.234.5"
                ' and fails.
                If Not Double.TryParse(p_strValeur.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, dblValeur) Then Return Nothing
                ' The invariant culture always writes a point as the decimal separator, which both
                ' filter syntaxes read.
                Return dblValeur.ToString(CultureInfo.InvariantCulture)
            Case eFilterTextBoxColumnType.ColumnInteger, eFilterTextBoxColumnType.ColumnId
                Dim lngValeur As Long
                ' Only an optional sign and digits are accepted; "12.0" is refused.
                If Not Long.TryParse(p_strValeur, NumberStyles.Integer, CultureInfo.InvariantCulture, lngValeur) Then Return Nothing
                Return lngValeur.ToString(CultureInfo.InvariantCulture)
            Case eFilterTextBoxColumnType.ColumnTime
                Dim intMinutes As Integer
                ' A time is written as a number of minutes, so the column is compared as an
                ' integer count of minutes.
                If Not f_Lire_Heure(p_strValeur, intMinutes) Then Return Nothing
                Return intMinutes.ToString(CultureInfo.InvariantCulture)
            Case eFilterTextBoxColumnType.ColumnBoolean
                Select Case p_strValeur.ToLowerInvariant
                    ' "x" has no false counterpart; an empty or other mark is unreadable.
                    Case "oui", "o", "1", "x", "vrai", "true", "yes", "y"
                        ' SQL gets 1/0, as for a bit column; a DataView gets the True/False
                        ' keywords.
                        Return If(p_eMoteur = eFilterTextBoxEngine.EngineSQL, "1", "True")
                    Case "non", "n", "0", "faux", "false", "no"
                        Return If(p_eMoteur = eFilterTextBoxEngine.EngineSQL, "0", "False")
                    Case Else
                        Return Nothing
                End Select
            Case eFilterTextBoxColumnType.ColumnDate
                Dim dteValeur As Date
                ' Used for the items of an IN list. The time part, if any, is kept, so a date
                ' alone matches only midnight there.
                If Not f_Lire_Date(p_strValeur, dteValeur, False) Then Return Nothing
                Return f_Date(dteValeur, p_eMoteur, p_strFormatDateSQL)
            Case Else
                ' Text and any other type are quoted, with quotes doubled: l'eau gives 'l''eau'.
                Return "'" & p_strValeur.Replace("'", "''") & "'"
        End Select
    End Function

    Private Shared Function f_Lire_Date(ByVal p_strTexte As String, ByRef p_dteValeur As Date, ByRef p_blnAvecHeure As Boolean) As Boolean
        ' The parse must match one of the formats exactly; spaces around the text and between
        ' parts are allowed.
        If Not Date.TryParseExact(p_strTexte, _astrFormatsDate, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, p_dteValeur) Then Return False
        ' A colon is enough to tell that a time was typed, since all the formats with an hour
        ' contain one.
        p_blnAvecHeure = p_strTexte.Contains(":")
        Return True
    End Function

    ''' <summary>"h:mm" gives minutes; a plain number is taken as it is.</summary>
    Private Shared Function f_Lire_Heure(ByVal p_strTexte As String, ByRef p_intMinutes As Integer) As Boolean
        Dim astrParties() As String = p_strTexte.Split(":"c)
        Dim intHeures, intMinutes As Integer
        ' One part, with no colon, is already the number of minutes: "90" gives 90.
        If astrParties.Length = 1 Then Return Integer.TryParse(p_strTexte, NumberStyles.Integer, CultureInfo.InvariantCulture, p_intMinutes)
        ' More than one colon, such as "1:2:3", or minutes outside 0..59 is refused. The hours
        ' themselves are not bounded.
        If astrParties.Length <> 2 OrElse Not Integer.TryParse(astrParties(0), intHeures) OrElse Not Integer.TryParse(astrParties(1), intMinutes) OrElse intMinutes < 0 OrElse intMinutes > 59 Then Return False
        ' For negative hours the minutes are subtracted too: "-1:30" gives -60 - 30 = -90 rather
        ' than -30. "1:30" gives 90.
        p_intMinutes = intHeures * 60 + If(intHeures < 0, -intMinutes, intMinutes)
        Return True
    End Function

    ''' <summary>A date literal: #MM/dd/yyyy HH:mm:ss# for a DataView, quoted SQLDateFormat for SQL.</summary>
    Private Shared Function f_Date(ByVal p_dteValeur As Date, ByVal p_eMoteur As eFilterTextBoxEngine, ByVal p_strFormatDateSQL As String) As String
        If p_eMoteur = eFilterTextBoxEngine.EngineSQL Then
            ' With no format given, SQL dates use the sortable form with a T between the date and
            ' the time.
            Dim strFormat As String = If(String.IsNullOrEmpty(p_strFormatDateSQL), "yyyy-MM-ddTHH:mm:ss", p_strFormatDateSQL)
            Return "'" & p_dteValeur.ToString(strFormat, CultureInfo.InvariantCulture) & "'"
        End If
        ' The invariant culture keeps the slashes and the month-first order whatever the user's
        ' culture is.
        Return "#" & p_dteValeur.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#"
    End Function

End Class
