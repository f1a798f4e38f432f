Imports System.IO
Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region "Etapes de la mise à jour"
    ' Mise_A_Jour finds each step under a name the sources hide. Each step runs the analysis of one
    ' kind of item, in the order a structure update needs them: tables and columns, column checks,
    ' fields and conditions, data, keys, lists and links, indexes, then the Oracle impacts.

    Private Function ExecuteEtape01(ByVal p_oElement As XmlElement) As Boolean
        Return fct_Script_Schema_TAB(p_oElement)
    End Function

    Private Function ExecuteEtape02(ByVal p_oElement As XmlElement) As Boolean
        Return CheckSourceColumns(p_oElement)
    End Function

    Private Function ExecuteEtape03(ByVal p_oElement As XmlElement) As Boolean
        Return CheckTypeColumns(p_oElement)
    End Function

    Private Function ExecuteEtape04(ByVal p_oElement As XmlElement) As Boolean
        Return CheckLengthColumns(p_oElement)
    End Function

    Private Function ExecuteEtape05(ByVal p_oElement As XmlElement) As Boolean
        Return ParseFields(p_oElement)
    End Function

    Private Function ExecuteEtape06(ByVal p_oElement As XmlElement) As Boolean
        Return ParseConditions(p_oElement)
    End Function

    Private Function ExecuteEtape07(ByVal p_oElement As XmlElement) As Boolean
        Return CreateScriptInsert(p_oElement)
    End Function

    Private Function ExecuteEtape08(ByVal p_oElement As XmlElement) As Boolean
        Return CreateScriptUpdate(p_oElement)
    End Function

    Private Function ExecuteEtape09(ByVal p_oElement As XmlElement) As Boolean
        Return ProcessPrimaryItems(p_oElement)
    End Function

    Private Function ExecuteEtape10(ByVal p_oElement As XmlElement) As Boolean
        Return ProcessSecondaryItems(p_oElement)
    End Function

    Private Function ExecuteEtape11(ByVal p_oElement As XmlElement) As Boolean
        Return ProcessFourPartElements(p_oElement)
    End Function

    Private Function ExecuteEtape12(ByVal p_oElement As XmlElement) As Boolean
        Return CreateLists(p_oElement)
    End Function

    Private Function ExecuteEtape13(ByVal p_oElement As XmlElement) As Boolean
        Return CreateLinks(p_oElement)
    End Function

    Private Function ExecuteEtape14(ByVal p_oElement As XmlElement) As Boolean
        Return fct_Script_Schema_IX(p_oElement)
    End Function

    Private Function ExecuteEtape15(ByVal p_oElement As XmlElement) As Boolean
        Return ParseItemScriptOracleTable(p_oElement) AndAlso ParseItemScriptOracleSentenceConsistency(p_oElement)
    End Function

#End Region

#Region "Création"

    ''' <summary>
    ''' Builds the structure of the connected base from the model file (Fichier_Modele, under the
    ''' application folder). With p_ExecuteCommandes the base itself is first created by the
    ''' commands of AddObjectScript and AddScriptEnd.
    ''' </summary>
    Private Function Creation(ByVal p_ExecuteCommandes As Boolean) As Boolean
        _lstScript = New List(Of String)

        If p_ExecuteCommandes Then
            AddObjectScript(_oDataConnection.DataBaseName)
            AddScriptEnd()
            If Not ExecuteCommandList() Then Return False
        End If

        Return Mise_A_Jour(_instance.strRepertoire & _strFichierModele)
    End Function

    ''' <summary>The scripts of a product sit in a folder named after it, in the application folder.</summary>
    Private Sub GetRootPath(ByVal p_strNomProduit As String)
        m_strRootPath = Path.Combine(_instance.strRepertoire, p_strNomProduit) & Path.DirectorySeparatorChar
        m_clsSession = New clsSessionDataScript(m_strRootPath)
    End Sub

    ''' <summary>
    ''' Lists the model files of the root folder in name order, leaving out the catalogue
    ''' CalreVoScriptBase.xml that LoadXMLFileBase reads.
    ''' </summary>
    Private Sub LoadScriptFile()
        Dim tabFichiers As String() = Directory.GetFiles(m_strRootPath, "*.xml")

        Array.Sort(tabFichiers, StringComparer.OrdinalIgnoreCase)
        For Each strFichier As String In tabFichiers
            If String.Compare(Path.GetFileName(strFichier), "CalreVoScriptBase.xml", StringComparison.OrdinalIgnoreCase) <> 0 Then
                m_strListeScriptFileName.Add(strFichier)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the catalogue in complete mode, then each listed model; stops at the first failure.
    ''' </summary>
    Private Function RunScripts() As Boolean
        If Not LoadXMLFileBase(True) Then Return False

        For Each strFichier As String In m_strListeScriptFileName
            If Not Mise_A_Jour(strFichier) Then Return False
        Next
        Return True
    End Function

#End Region

#Region "Scripts par moteur"
    ' A script of the catalogue runs only on the engine it is written for. eDataEngine names no
    ' Access, PostgreSQL or IBM i engine, so no connection runs their scripts: they are skipped.

    Private Function ExecuteOracleScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.Oracle)
    End Function

    Private Function ExecuteInformixScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.Informix)
    End Function

    Private Function ExecuteAccessScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, Nothing)
    End Function

    Private Function MergeOracleScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.Oracle)
    End Function

    Private Function MergeInformixScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.Informix)
    End Function

    Private Function MergeAccessScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, Nothing)
    End Function

    Private Function MergeSQLScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.SQLServer)
    End Function

    Private Function MergeMySqlScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.MySQL)
    End Function

    Private Function MergePostgresSQLScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, Nothing)
    End Function

    Private Function UserOracleScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.Oracle)
    End Function

    Private Function UserSQLScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.SQLServer)
    End Function

    Private Function UserMySqlScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, eDataEngine.MySQL)
    End Function

    Private Function UserIBMIScript(ByVal p_oElement As XmlElement) As Boolean
        Return f_Script_Moteur(p_oElement, Nothing)
    End Function

    ''' <summary>Section "Full" of the catalogue: each script it holds runs on its engine.</summary>
    Private Function ExecuteFullScript(ByVal p_oElement As XmlElement) As Boolean
        For Each oNoeud As XmlNode In p_oElement.ChildNodes
            If TypeOf oNoeud Is XmlElement Then
                If Not f_Script_Moteur(CType(oNoeud, XmlElement), f_Moteur_Script(oNoeud.Name)) Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>Runs the element's text when p_eMoteur is the engine of the connection.</summary>
    Private Function f_Script_Moteur(ByVal p_oElement As XmlElement, ByVal p_eMoteur As eDataEngine?) As Boolean
        If Not p_eMoteur.HasValue OrElse _oDataConnection.DataEngine <> p_eMoteur.Value Then Return True
        Return ExecuteNonQueryScript(p_oElement.InnerText)
    End Function

    ''' <summary>Engine of a script element, by the names the catalogue gives them.</summary>
    Private Shared Function f_Moteur_Script(ByVal p_strNom As String) As eDataEngine?
        Select Case p_strNom
            Case "SQL Script"
                Return eDataEngine.SQLServer
            Case "Oracle Script"
                Return eDataEngine.Oracle
            Case "Informix Script"
                Return eDataEngine.Informix
            Case "MySql Script"
                Return eDataEngine.MySQL
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

End Class
