' Builds a list of the databases on a SQL Server instance whose names match a pattern made from an
' extension, and numbers each one from the pattern's first capture group. Each constructor stores
' its inputs and then calls Remplir. Remplir reads the server's database schema over
' m_objConnexion and passes the rows to RemplirTableau, which fills the sorted internal
' collection. The first two constructors open and close their own connection from
' strConnectionString, while the third reuses one it is given. Load errors are caught, so a failed
' load leaves the collection empty instead of throwing.
Imports System.Data.SqlClient

Imports System.Runtime.InteropServices

Imports System.Data.OleDb

Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

Public Class claCollectionBasesSQLSERVER

    ''' <summary>
    ''' Initialise une instance de la collection de tous les bases
    ''' </summary>
    ''' <param name="p_instanceServeur">Instance sql server à requéter</param>
    ''' <param name="p_strExtension">Extension des noms des bases à lister</param>
    Public Sub New(ByVal p_instanceServeur As claInstanceSQLSERVER, ByVal p_strExtension As String)
        ' Initialise la liste interne
        Me.m_strExtension = p_strExtension
        Me.m_instanceServeur = p_instanceServeur
        Me.m_objConnexion = Nothing
        Me.dctListeBases = New SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)
        ' Peuple la liste interne 
        Try
            ' strConnectionString reads m_instanceServeur, so that field must be assigned before
            ' this line; the user and password fields are still Nothing here.
            Me.m_objConnexion = New SqlConnection(strConnectionString)
            Me.m_objConnexion.Open()
            Remplir()
            Me.m_objConnexion.Close()
        Catch dbEx As SqlException
            If dbEx.ErrorCode = 1002 Then

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Initialise une instance de la collection de tous les bases
    ''' </summary>
    Public Sub New(ByVal p_instanceServeur As claInstanceSQLSERVER, ByVal p_strExtension As String, ByVal p_strNom As String, ByVal p_strPwd As String)
        ' Initialise la liste interne
        Me.m_strExtension = p_strExtension
        Me.m_instanceServeur = p_instanceServeur
        Me.m_objConnexion = Nothing
        Me.dctListeBases = New SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)
        ' Peuple la liste interne 
        Me.m_strNomUser = p_strNom
        Me.m_strPwd = p_strPwd
        Try
            ' The credentials are assigned above this line so that strConnectionString can include
            ' them.
            Me.m_objConnexion = New SqlConnection(strConnectionString)
            Me.m_objConnexion.Open()
            Remplir()
            Me.m_objConnexion.Close()
        Catch dbEx As SqlException
            If dbEx.ErrorCode = 1002 Then

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This constructor neither opens nor closes the supplied connection, but GetSchema needs it
    ''' open; if it is closed, Remplir catches the failure and the list stays empty.
    ''' </summary>
    Public Sub New(ByVal p_SQLConnection As claSQLConnection, ByVal p_strExtension As String)
        ' Initialise la liste interne
        Me.m_strExtension = p_strExtension
        Me.m_instanceServeur = Nothing
        Me.m_objConnexion = p_SQLConnection.SQLConnection

        Me.dctListeBases = New SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)
        ' Peuple la liste interne 
        Remplir()
    End Sub
    ''' <summary>
    ''' Sert à lister les bases
    ''' </summary>
    Public ReadOnly Property ListeBases() As Generic.List(Of claBaseSQLSERVER)
        Get
            ' Each call returns a new list in the SortedList's key order, so changes a caller
            ' makes to it leave the internal collection untouched.
            Dim oBases As New Generic.List(Of claBaseSQLSERVER)
            For Each b As claBaseSQLSERVER In dctListeBases.Values
                oBases.Add(b)
            Next
            Return oBases
        End Get
    End Property
    ''' <summary>
    ''' Every exception is caught here, so a failure partway through RemplirTableau keeps the
    ''' entries already added.
    ''' </summary>
    Private Sub Remplir()

        Dim tabBases As DataTable
        Try
            ' vide la liste interne
            tabBases = Me.m_objConnexion.GetSchema(SqlClientMetaDataCollectionNames.Databases)
            ' Clearing only after GetSchema succeeds keeps the previous contents if the schema
            ' query throws.
            dctListeBases.Clear()
            ' clpeuple la liste interne
            Me.RemplirTableau(tabBases)

        Catch dbEx As SqlException
            If dbEx.ErrorCode = 1002 Then

            End If
        Catch ex As Exception

        End Try
    End Sub
    <ComVisible(False)> _
    Private Function strConnectionString() As String
        ' In Visual Basic, Nothing compares equal to String.Empty, so the first constructor's
        ' unset credentials become empty strings; a password given with an empty user name is
        ' dropped.
        If m_strNomUser = String.Empty Then
            m_strNomUser = String.Empty
            m_strPwd = String.Empty
        End If

        Return String.Concat(New String() {"", Me.m_instanceServeur.Serveur_Instance, "", m_strNomUser, "", m_strPwd, ""})
    End Function
    ''' <summary>
    ''' Remplir tableau des bases sql server
    ''' </summary>
    Private Sub RemplirTableau(ByVal tabBases As DataTable)

        Dim strBasenaming As String = String.Empty

        strBasenaming = "" & m_strExtension & ""
        ' The extension is used as a regular expression, so it needs at least one capture group or
        ' no database is kept.
        Dim regexMonregex As New Regex(strBasenaming)
        Dim oBase As claBaseSQLSERVER
        For Each rw As DataRow In tabBases.Rows
            Dim oelemBase As Match = regexMonregex.Match(CStr(rw.Item("name")))
            If oelemBase.Success AndAlso oelemBase.Groups.Count > 1 Then
                oBase = New claBaseSQLSERVER(CStr(rw.Item("Name")))
                ' CInt must succeed on group 1: a captured "12" gives Numero_Base 12, while a
                ' non-numeric capture throws and ends the fill.
                oBase.Numero_Base = CInt(oelemBase.Groups(1).Value)
                Dim strKey As New claKeyBaseSQLSERVER(CStr(rw.Item("Name")))
                ' Id is the count before the add, so matching rows get 0, 1, 2 in schema row
                ' order, whatever their sorted position.
                oBase.Id = Me.dctListeBases.Count
                ' A duplicate key makes Add throw, which ends the fill through the catch in
                ' Remplir.
                dctListeBases.Add(strKey, oBase)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This connection is owned by the object in the first two constructors; in the third it
    ''' belongs to the caller's claSQLConnection.
    ''' </summary>
    Dim m_objConnexion As SqlConnection

    Dim m_instanceServeur As claInstanceSQLSERVER
    Dim m_strExtension As String
    Dim m_strNomUser As String
    Dim m_strPwd As String
    ''' <summary>
    ''' Collection interne des bases
    ''' </summary>
    Dim dctListeBases As SortedList(Of claKeyBaseSQLSERVER, claBaseSQLSERVER)

End Class
