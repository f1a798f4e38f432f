' Reads a script's header entries from an XML document, either into a caller-supplied
' stInformationScript or into this object's own fields. LoadScriptInformation stops at the first
' missing or unreadable entry: it stores an error text in _strLastError and returns False, so
' later entries stay unread. CheckVersionsMatch then reads the per-script records in
' _instance.listScript to set the version-update flag. The shared helpers after it each pass their
' inputs to one framework or runtime call and return that call's result.
Imports System.Xml
Imports System.Reflection
Partial Public MustInherit Class claDataScript

    Private w As String
    ''' <summary>
    ''' Receives the application revision when LoadScriptInformation runs without a target record
    ''' (see the branch that assigns Me.z).
    ''' </summary>
    Private z As Integer

    ''' <summary>
    ''' Reads eight header entries in a fixed order: description, program version, result/SQL
    ''' version, application revision, result revision, application version, program code and
    ''' multi-pass flag. When p_oInformation is Nothing, the values go to _instance and to private
    ''' fields instead.
    ''' </summary>
    Private Function LoadScriptInformation(ByVal p_oDocument As XmlDocument, Optional ByVal p_oInformation As stInformationScript = Nothing) As Boolean
        Dim l_objEntree As XmlElement, l_objEntete As XmlElement
        ' Checks the document's structure first. A nested child list must hold exactly two nodes,
        ' and any other count fails before anything is written.
        If claSQLFillAdapter.f_Nombre_Noeuds(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(My.MyComputer.f_Noeud_Indice(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(p_oDocument, "Ĥ"c, "Ş"c), 1, 887, 889), "Đ"c, "Ū"c), "ĝ"c, "ī"c) <> 2 Then Me._strLastError = claSQLReader.Ⴐ(2, 871969902, 2) : Return False
        ' A non-zero comparison result means the node's name differs from the expected text, so
        ' the document is rejected.
        If Global.Proxys.Textes.f_Comparer(Of String, String)(claOraReader.f_Nom_Noeud(Of XmlNode)(My.MyComputer.f_Noeud_Indice(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(My.MyComputer.f_Noeud_Indice(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(p_oDocument, "Ǣ"c, "Ƙ"c), 1, 736, 750), ChrW(&H31F), ChrW(&H365)), 0, 389, 395), "Ŀ"c, 268), My.MyApplication.Ⴀ(6, 13, 987046420, ChrW(&H15)), False, 472, "Ǯ"c) <> 0 Then Me._strLastError = claSQLReader.Ⴐ(27, 871969949, 4) : Return False
        ' Takes the header element from the same path that the name check above just validated.
        ' Each later lookup searches only inside it.
        l_objEntete = CType(My.MyComputer.f_Noeud_Indice(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(My.MyComputer.f_Noeud_Indice(Of XmlNodeList)(claOraReader.f_Noeuds_Enfants(Of XmlNode)(p_oDocument, "ȁ"c, "ɻ"c), 1, 170, 164), "ͽ"c, ChrW(&H307)), 0, 412, 402), XmlElement)
        ' RechercheNoeud returns Nothing for an absent entry, and the next line turns that into a
        ' failure.
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(4, 28, 987051080, ChrW(&H93))), XmlElement)
        If l_objEntree Is Nothing Then Me._strLastError = My.MyApplication.Ⴀ(7, 31, 987051077, "¡"c) : Return False
        If p_oInformation IsNot Nothing Then
            p_oInformation.strDescription = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 470, 415)
        Else
            Me._instance.strDescription = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 424, 481)
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(3, 30, 987051034, "W"c)), XmlElement)
        If l_objEntree Is Nothing Then Me._strLastError = My.MyApplication.Ⴀ(7, 11, 987051008, ChrW(&H9D)) : Return False
        If p_oInformation IsNot Nothing Then
            p_oInformation.strNumVersionProgramme = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 51, 122)
        Else
            Me._instance.strVersionProgramme = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 516, 589)
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(1, 15, 987051227, ChrW(7))), XmlElement)
        ' TypeOf on Nothing is False, so this rejects a missing entry just as the Is Nothing
        ' checks do.
        If Not TypeOf l_objEntree Is XmlElement Then Me._strLastError = My.MyApplication.Ⴀ(4, 21, 987051202, "í"c) : Return False
        If p_oInformation IsNot Nothing Then
            p_oInformation.strNumVersionResultat = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 538, 595)
        Else
            Me._instance.strVersionSQL = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 538, 595)
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(5, 19, 987051163, "9"c)), XmlElement)
        If Not TypeOf l_objEntree Is XmlElement Then Me._strLastError = My.MyApplication.Ⴀ(5, 12, 987051139, "é"c) : Return False
        If p_oInformation IsNot Nothing Then
            ' With a target record, revision text that does not parse as an integer fails the
            ' whole load.
            If Not claDataReader.f_Essayer_Entier(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 836, 781), p_oInformation.intNumRevisionApplication, 705, 734) Then Me._strLastError = claSQLReader.Ⴐ(12, 871969991, 1) : Return False
        Else
            ' Unlike the target branch, this branch has no failure exit. Whatever
            ' f_Longueur_Ou_Entier returns is kept in z rather than in _instance.
            Me.z = claDataObjectProvider.f_Longueur_Ou_Entier(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 948, 1021), 710, 667)
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(7, 31, 987051858, "»"c)), XmlElement)
        If Not TypeOf l_objEntree Is XmlElement Then Me._strLastError = My.MyApplication.Ⴀ(5, 9, 987051847, ")"c) : Return False
        If p_oInformation IsNot Nothing Then
            If Not claDataReader.f_Essayer_Entier(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 512, 585), p_oInformation.intNumRevisionResultat, 597, 586) Then Me._strLastError = claSQLReader.Ⴐ(6, 871970059, 7) : Return False
        Else
            Me._instance.intRevisionSQL = claDataObjectProvider.f_Longueur_Ou_Entier(Of String)(claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 76, 5), 36, 121)
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(3, 13, 987051797, ChrW(&H96))), XmlElement)
        If l_objEntree Is Nothing Then Me._strLastError = My.MyApplication.Ⴀ(4, 7, 987051833, "m"c) : Return False
        If p_oInformation IsNot Nothing Then
            p_oInformation.strNumVersionApplication = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 269, 324)
        Else
            ' Without a target record, the application version is stored as the dependency
            ' version.
            Me._strVersionDependance = claParseScript.f_Texte_Element(Of XmlElement)(l_objEntree, 49, 120)
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(2, 17, 987051977, "Å"c)), XmlElement)
        If l_objEntree Is Nothing Then Me._strLastError = My.MyApplication.Ⴀ(8, 6, 987052019, "a"c) : Return False
        If p_oInformation IsNot Nothing Then
            ' Reads the raw InnerText here, unlike the other text entries, which go through
            ' f_Texte_Element.
            p_oInformation.strCodeProgramme = l_objEntree.InnerText
        Else
            Me._strCodeProgramme = l_objEntree.InnerText
        End If
        l_objEntree = CType(RechercheNoeud(l_objEntete, My.MyApplication.Ⴀ(0, 12, 987051923, "?"c)), XmlElement)
        If Not TypeOf l_objEntree Is XmlElement Then Me._strLastError = My.MyApplication.Ⴀ(5, 0, 987051909, "|"c) : Return False
        If p_oInformation IsNot Nothing Then
            ' Boolean.TryParse accepts only "True" or "False", ignoring case and surrounding white
            ' space. For example, "true " passes, while "1" fails the load.
            If Boolean.TryParse(l_objEntree.InnerText, p_oInformation.blnMultiPasse) = False Then Me._strLastError = claSQLReader.Ⴐ(29, 871970124, 3) : Return False
        Else
            If Boolean.TryParse(l_objEntree.InnerText, Me._instance.blnIsMultiPasse) = False Then Me._strLastError = claSQLReader.Ⴐ(27, 871970122, 5) : Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets blnIsMAJVersion at the first script whose two revision numbers are equal but whose
    ''' version strings compare unequal. For example, revisions 3 and 3 with versions "2.1" and
    ''' "2.2" set the flag, while revisions 3 and 4 are skipped whatever their versions. The method
    ''' only ever sets the flag to True.
    ''' </summary>
    Private Sub CheckVersionsMatch()
        For Each l_objScript As stInformationScript In Me._instance.listScript
            If l_objScript.intNumRevisionApplication = l_objScript.intNumRevisionResultat AndAlso Global.Proxys.Textes.f_Comparer(Of String, String)(l_objScript.strNumVersionApplication, l_objScript.strNumVersionResultat, False, 861, ChrW(&H36B)) <> 0 Then
                Me._instance.blnIsMAJVersion = True
                Return
            End If
        Next
    End Sub

    <System.Security.SecuritySafeCritical>
    Friend Shared Function NewRowOf(Of T0 As DataTable)(ByVal p_oTable As T0, ByVal i As Char, ByVal x As Short) As DataRow
        Return p_oTable.NewRow()
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function ToStringOf(ByVal p_intValeur As Integer, ByVal i As Short, ByVal x As Integer) As String
        Return CStr(p_intValeur)
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function ConcatenateOf(Of T0, T1)(ByVal p_oA As T1, ByVal p_oB As T0, ByVal x As Char, ByVal y As Integer) As Object
        Return CObj(p_oA) & CObj(p_oB)
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function RowItemOf(Of T0 As DataRow, T1 As Class)(ByVal p_oLigne As T0, ByVal p_oColonne As T1, ByVal x As Integer, ByVal y As Integer) As Object
        Return DirectCast(p_oLigne, DataRow).Item(DirectCast(CObj(p_oColonne), String))
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function DirOf(Of T0 As Class)(ByVal p_oChemin As T0, ByVal p_eAttributs As FileAttribute, ByVal x As Char, ByVal y As Char) As String
        Return Dir(DirectCast(CObj(p_oChemin), String), p_eAttributs)
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function GetMethodsOf(Of T0 As Type)(ByVal p_oType As T0, ByVal p_eOptions As BindingFlags, ByVal x As Char, ByVal y As Integer) As MethodInfo()
        Return p_oType.GetMethods(p_eOptions)
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function MemberNameOf(Of T0 As MemberInfo)(ByVal p_oMembre As T0, ByVal i As Integer, ByVal x As Integer) As String
        Return p_oMembre.Name
    End Function

    <System.Security.SecuritySafeCritical>
    Friend Shared Function FormatOf(Of T0 As Class)(ByVal p_oFormat As T0, ByVal p_tabArguments As Object(), ByVal x As Short, ByVal y As Short) As String
        Return String.Format(DirectCast(CObj(p_oFormat), String), p_tabArguments)
    End Function
End Class
