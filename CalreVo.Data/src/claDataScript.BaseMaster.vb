' Builds a master base by reading a script manifest and handing each entry to a per-database
' routine. LoadXMLFileBase loads CalreVoScriptBase.xml from the session path and walks ScriptBase,
' then Scripts. It sends each child of the Script, Merge and User sections to the matching
' Execute, Merge or User routine by element name. The whole Full section goes to
' ExecuteFullScript, but only in complete mode. Processing stops at the first routine that returns
' False, and Creation_Base_Master is the public entry that runs the setup steps in a fixed order.
Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region "Attributes"
    Private m_strRootPath As String
    ''' <summary>
    ''' Recreated empty at the start of each Creation_Base_Master call, so file names from an
    ''' earlier run never carry over.
    ''' </summary>
    Private m_strListeScriptFileName As List(Of String)
    ''' <summary>
    ''' Supplies strPath, which is joined to the file name with no separator added, so it must
    ''' already end with one, e.g. "C:\Base\" gives "C:\Base\CalreVoScriptBase.xml".
    ''' </summary>
    Private m_clsSession As clsSessionDataScript
#End Region

#Region "Method"

#Region "Private"

    ' Je charge le xml qui contient le fichier des scripts à jouer.
    '
    Private Function LoadXMLFileBase(ByVal p_blnComplet As Boolean) As Boolean

        Dim objXMLFileBase As XmlDocument = New XmlDocument()
        ' Charger le document XML
        objXMLFileBase.Load(m_clsSession.strPath & "CalreVoScriptBase.xml")

        ' Only top-level nodes named ScriptBase are walked; the XML declaration and any other
        ' top-level node are passed over.
        For Each objMergeElementXML As XmlNode In objXMLFileBase.ChildNodes
            If (objMergeElementXML.Name = "ScriptBase") Then
                For Each objBaseElementXML As XmlNode In objMergeElementXML.ChildNodes
                    ' Inside ScriptBase only Scripts elements are read; if there are several, each
                    ' is processed in document order.
                    If (objBaseElementXML.Name = "Scripts") Then
                        For Each objScriptElementXML As XmlElement In objBaseElementXML.ChildNodes
                            ' Sections run in the order they appear in the file, so reordering the
                            ' XML reorders script execution; unknown section names are ignored
                            ' without error.
                            Select Case objScriptElementXML.Name
                                Case "Script"
                                    For Each objChildXML As XmlElement In objScriptElementXML.ChildNodes
                                        Select Case objChildXML.Name
                                            ' Child elements whose name matches no case are
                                            ' skipped silently rather than treated as failures.
                                            Case "Oracle Script"
                                                If (Not ExecuteOracleScript(objChildXML)) Then
                                                    Return False
                                                End If
                                            Case "Informix Script"
                                                If (Not ExecuteInformixScript(objChildXML)) Then
                                                    Return False
                                                End If
                                            Case "Access Script"
                                                If (Not ExecuteAccessScript(objChildXML)) Then
                                                    Return False
                                                End If
                                        End Select
                                    Next
                                ' Merge has one more level of nesting: only its Custom Script
                                ' children are opened, and their children are dispatched to the
                                ' Merge routines.
                                Case "Merge"
                                    For Each objMergeChildXML As XmlElement In objScriptElementXML.ChildNodes
                                        Select Case objMergeChildXML.Name
                                            ' Merge accepts a wider set of targets than Script:
                                            ' SQL, MySql and PostgresSQL on top of Oracle,
                                            ' Informix and Access.
                                            Case "Custom Script"
                                                For Each objChildXML As XmlElement In objMergeChildXML.ChildNodes
                                                    Select Case objChildXML.Name
                                                        Case "Oracle Script"
                                                            If (Not MergeOracleScript(objChildXML)) Then
                                                                Return False
                                                            End If
                                                        Case "Informix Script"
                                                            If (Not MergeInformixScript(objChildXML)) Then
                                                                Return False
                                                            End If
                                                        Case "Access Script"
                                                            If (Not MergeAccessScript(objChildXML)) Then
                                                                Return False
                                                            End If
                                                        Case "SQL Script"
                                                            If (Not MergeSQLScript(objChildXML)) Then
                                                                Return False
                                                            End If
                                                        Case "MySql Script"
                                                            If (Not MergeMySqlScript(objChildXML)) Then
                                                                Return False
                                                            End If
                                                        Case "PostgresSQL Script"
                                                            If (Not MergePostgresSQLScript(objChildXML)) Then
                                                                Return False
                                                            End If
                                                    End Select
                                                Next
                                        End Select
                                    Next
                                ' User covers a different set: Oracle, SQL, MySql and IBM I, with
                                ' no Informix or Access case.
                                Case "User"
                                    For Each objChildXML As XmlElement In objScriptElementXML.ChildNodes
                                        Select Case objChildXML.Name
                                            Case "Oracle Script"
                                                If (Not UserOracleScript(objChildXML)) Then
                                                    Return False
                                                End If
                                            Case "SQL Script"
                                                If (Not UserSQLScript(objChildXML)) Then
                                                    Return False
                                                End If
                                            Case "MySql Script"
                                                If (Not UserMySqlScript(objChildXML)) Then
                                                    Return False
                                                End If
                                            Case "IBM I Script"
                                                If (Not UserIBMIScript(objChildXML)) Then
                                                    Return False
                                                End If
                                        End Select
                                    Next
                                ' The whole "Full" element goes to ExecuteFullScript, not its
                                ' children one by one. When p_blnComplet is False the section is skipped
                                ' and does not count as a failure.
                                Case "Full"
                                    ' Si on est en mode complet
                                    If (p_blnComplet) Then
                                        If (Not ExecuteFullScript(objScriptElementXML)) Then
                                            Return False
                                        End If
                                    End If
                            End Select
                        Next
                    End If
                Next
            End If
        Next

        ' Reached only when every routine called returned True, which includes a file with no
        ' matching sections at all.
        Return True

    End Function

#End Region

#Region "Public"

    ''' <summary>
    ''' Public entry that prepares the script list, resolves the root path from the product name and
    ''' loads the script file before running the scripts.
    ''' </summary>
    Public Function Creation_Base_Master(
    ByVal p_strNomProduit As String) As Boolean

        m_strListeScriptFileName = New List(Of String)

        ' The calls must stay in this order, because the list has to exist and the path has to be
        ' set before the script file is loaded and run.
        Call GetRootPath(p_strNomProduit)

        Call LoadScriptFile()

        ' The method's success is whatever RunScripts reports; the two earlier calls return
        ' nothing that is checked here.
        Return RunScripts()

    End Function

#End Region

#End Region

End Class
