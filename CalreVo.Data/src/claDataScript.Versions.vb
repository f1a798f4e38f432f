Imports System.Reflection

Partial Public MustInherit Class claDataScript

#Region "Version_Revision_SiteWEB"

    ''' <summary> Recherche dans le dossier "DataScript" (ou le parent) des informations des scripts </summary>
    ''' <param name="p_VersionDepart"></param>
    ''' <param name="p_VersionDestination"></param>
    ''' <param name="p_intRevisionDepart"></param>
    ''' <param name="p_intRevisionDestination"></param>
    ''' <returns>Nombre de scripts SQL trouvés</returns>
    ''' <remarks></remarks>
    Public Function Recherche_ListeScripts(ByVal p_VersionDepart As Version, ByVal p_VersionDestination As Version, ByVal p_intRevisionDepart As Integer, ByVal p_intRevisionDestination As Integer) As Integer
        ' The list is rebuilt on every search, so repeated calls never pile up scripts from an
        ' earlier search.
        Me._instance.listScript = New List(Of stInformationScript)
        Recherche_FichiersScripts(p_VersionDepart, p_VersionDestination, p_intRevisionDepart, p_intRevisionDestination)
        Me.CheckVersionsMatch()
        Return Me._instance.listScript.Count
    End Function

    ''' <summary> Vérifie si le scripts SQL peuvent être exécutés </summary>
    ''' <param name="p_VersionDepart"></param>
    ''' <param name="p_VersionDestination"></param>
    ''' <param name="p_intRevisionDepart"></param>
    ''' <param name="p_intRevisionDestination"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Recherche_FichiersScripts(ByVal p_VersionDepart As Version, ByVal p_VersionDestination As Version, ByVal p_intRevisionDepart As Integer, ByVal p_intRevisionDestination As Integer) As Boolean
        'Objets du script en cours d'analyse
        Dim objScriptSQL As stInformationScript
        Dim objVersionTemporaire As New Version
        Dim p_ListeScript() As String

        ' GetFiles returns files in no guaranteed order, which is why the list is sorted before
        ' returning.
        p_ListeScript = IO.Directory.GetFiles(Me._instance.strRepertoire & "\..\DataScript", "ScriptSQL_*_*_*")

        'Parcours des fichiers pour récupération des intructions exécutables
        For Each strScriptSQL As String In p_ListeScript

            objScriptSQL = Informations_Fichier(strScriptSQL)

            If objScriptSQL Is Nothing = False Then
                'Vérification des versions du script
                If Version.TryParse(objScriptSQL.strNumVersionApplication, objVersionTemporaire) = True AndAlso _
                        (objVersionTemporaire >= p_VersionDepart And objVersionTemporaire <= p_VersionDestination) Then
                    ' Version equality compares every component, so "2.1" and "2.1.0" are not
                    ' equal, because the first has no Build part.
                    If p_VersionDepart = objVersionTemporaire Then
                        ' At the start version, scripts whose starting revision is below the
                        ' base's current revision are left out.
                        If p_intRevisionDepart > objScriptSQL.intNumRevisionApplication Then
                        Else
                            Me._instance.listScript.Add(objScriptSQL)
                        End If
                    ElseIf p_VersionDestination = objVersionTemporaire Then
                        ' At the target version, only scripts whose resulting revision does not go
                        ' past the target revision are kept.
                        If p_intRevisionDestination < objScriptSQL.intNumRevisionResultat Then
                        Else
                            Me._instance.listScript.Add(objScriptSQL)
                        End If
                    Else
                        Me._instance.listScript.Add(objScriptSQL)
                    End If
                End If
            End If
        Next
        'Effectue un tri sur la liste pour les exécutions dans l'ordre disque des scripts (Variable dans entête)
        Me._instance.listScript.Sort(New stInformationScriptComparer())
        Return True
    End Function
#End Region

#Region "Mise_A_Jour"
    ''' <summary> Appel à la mise à jour </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Execute_Mise_A_Jour(Optional ByVal p_DataConnection As claDataConnection = Nothing) As Boolean
        Dim VersionPrecedenteBase As New Version
        Dim intRevisionDebutBase As Integer
        Dim VersionPrecedenteResultat As New Version
        Dim intRevisionInitialeBase As Integer
        Dim VersionBase As New Version
        Dim VersionInitialeBase As New Version
        Dim blnResultatSQL As Boolean
        Dim oMethodInfo() As MethodInfo
        Dim MethodInfo As MethodInfo
        Dim NumScriptActuel As Integer
        Dim NomMethode() As String
        Dim strNomMethode As String

        ' A connection passed in replaces the stored one for this and later calls.
        If p_DataConnection Is Nothing = False Then
            Me._oDataConnection = p_DataConnection
        End If

        If Me._oDataConnection Is Nothing Then
            Return False
        End If

        If Me._oDataConnection.IsReady = False Then
            Try
                Me._oDataConnection.Open()
            Catch ex As Exception
                blnResultatSQL = False
                Return blnResultatSQL
            End Try
        End If

        Me._oDataConnection.BeginTransaction()

        If Me.Lecture_Version_Base(VersionPrecedenteBase) = False Then
            Me._oDataConnection.Rollback()
            Return False
        End If
        ' A revision that cannot be read or parsed counts as 0.
        intRevisionDebutBase = Lecture_Revision_Base()
        ' The starting version and revision are kept so they can be written back if any step
        ' fails.
        intRevisionInitialeBase = intRevisionDebutBase
        VersionInitialeBase = VersionPrecedenteBase

        ' The scripts form a chain. A script runs only when its starting version and revision
        ' equal the state left by the previous script. Any other script is skipped, so this
        ' depends on the sort order.
        For NumScriptActuel = 0 To Me._instance.listScript.Count - 1
            Dim objInfoScrpit As Object = Me._instance.listScript(NumScriptActuel)
            ' An unparsable script version or a resulting revision of 0 ends the loop early, but
            ' the scripts already applied are still committed.
            If Version.TryParse(CType(objInfoScrpit, stInformationScript).strNumVersionApplication, VersionBase) = False Then
                'La version du script n'a pas de valeur
                Exit For
            End If

            'La valeur d'incrément de la version du script ne peut être vide
            If Version.TryParse(CType(objInfoScrpit, stInformationScript).strNumVersionResultat, VersionPrecedenteResultat) = False Then Continue For

            'Le numéro de Revision de données à utiliser est le numéro de Revision résultat, si le script intègre la mise à jour totale du numéro de Revision
            'Sinon le numéro de Revision intégré doit être spécifié
            If CType(objInfoScrpit, stInformationScript).intNumRevisionResultat = 0 Then Exit For

            'Tentative de mise à jour pour chaque script (abandonnée si le script ou autre échoue)
            If CType(objInfoScrpit, stInformationScript).intNumRevisionApplication <> intRevisionDebutBase Then Continue For

            'La version du script doit être celle de la base
            If VersionBase <> VersionPrecedenteBase Then Continue For

            If Mise_A_Jour(CType(objInfoScrpit, stInformationScript).strChemin) = False Then
                Me._oDataConnection.Rollback()
                Mise_A_Jour_Version_Base(VersionInitialeBase)
                Mise_A_Jour_Revision_Base(intRevisionInitialeBase)
                Return False
            End If

            If Mise_A_Jour_Version_Base(VersionPrecedenteResultat) = False Then
                Me._oDataConnection.Rollback()
                Mise_A_Jour_Version_Base(VersionInitialeBase)
                Mise_A_Jour_Revision_Base(intRevisionInitialeBase)
                Return False
            End If
            ' The next script must start from the version just written.
            VersionPrecedenteBase = VersionPrecedenteResultat

            If Mise_A_Jour_Revision_Base(CType(objInfoScrpit, stInformationScript).intNumRevisionResultat) = False Then
                Me._oDataConnection.Rollback()
                Mise_A_Jour_Version_Base(VersionInitialeBase)
                Mise_A_Jour_Revision_Base(intRevisionInitialeBase)
                Return False
            End If
            ' The next script must start from the revision just written.
            intRevisionDebutBase = CType(objInfoScrpit, stInformationScript).intNumRevisionResultat

            ' The name follows the pattern prefix, Major, separator, Minor, separator, Build,
            ' separator, revision. For result version 2.1.0 and revision 5, the parts are 2, 1, 0
            ' and 5.
            NomMethode = {GetphrDebutProcedure, CStr(VersionPrecedenteResultat.Major), GetphrSeparateurProcedure, CStr(VersionPrecedenteResultat.Minor), GetphrSeparateurProcedure, CStr(VersionPrecedenteResultat.Build), GetphrSeparateurProcedure, CStr(CType(objInfoScrpit, stInformationScript).intNumRevisionResultat)}
            strNomMethode = String.Concat(NomMethode)
            ' Only non-public instance methods are searched, and they are invoked with no
            ' arguments, so a matching method must be parameterless. Every overload with that name
            ' runs.
            oMethodInfo = Me.GetType.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            For Each MethodInfo In oMethodInfo
                If MethodInfo.Name = strNomMethode Then
                    Try
                        MethodInfo.Invoke(Me, Nothing)
                    Catch ex As Exception
                        Me._oDataConnection.Rollback()
                        Throw
                    End Try
                End If
            Next
        Next

        ' This commit also runs when the loop stopped early or applied no script.
        Me._oDataConnection.Commit()
        Return True
    End Function

#Region "Mises_A_Jour_Bases"

    ''' <summary> Mise à jour de la version de la base </summary>
    ''' <param name="p_VersionBase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function Mise_A_Jour_Version_Base(ByRef p_VersionBase As Version) As Boolean
        Dim Requete As String

        Requete = String.Format(GetphrMAJ_Version_Base, New Object() {p_VersionBase.Major & GetphrSeparateurVersion & p_VersionBase.Minor & GetphrSeparateurVersion & p_VersionBase.Build, GetphrSeparateurValeur, GetphrNomTable, GetphrVariable_Version_Base})
        Return ExecuteNonQueryScript(Requete)
    End Function

    ''' <summary> Mise à jour du numéro de Revision de la base </summary>
    ''' <param name="p_RevisionBase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function Mise_A_Jour_Revision_Base(ByRef p_RevisionBase As Integer) As Boolean
        Dim Requete As String

        Requete = String.Format(GetphrMAJ_Revision_Base, New Object() {p_RevisionBase, GetphrSeparateurValeur, GetphrNomTable, GetphrVariable_Revision_Base})

        ' When the first update statement fails, a second statement form is tried, and its result
        ' decides the return value.
        If Me.ExecuteNonQueryScript(Requete) = False Then
            Requete = String.Format(GetphrMAJ_Revision_Base2, New Object() {p_RevisionBase, GetphrSeparateurValeur,
                                    GetphrVariableNumRevisionResultat, GetphrSeparateurValeur})
            Return Me.ExecuteNonQueryScript(Requete)
        End If

        Return True
    End Function
#End Region

    ''' <summary> Lecture de la version de la base </summary>
    ''' <param name="p_VersionBase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function Lecture_Version_Base(ByRef p_VersionBase As Version) As Boolean
        Dim Requete As String
        Dim strVersion As String

        strVersion = String.Empty

        Requete = String.Format(GetphrLecture_Version_Base, GetphrColonne_Valeur, GetphrNomTable, GetphrVariable_Version_Base)

        If ExecuteScalarScriptResult(Requete, strVersion) = False Then
            Return False
        Else
            ' Version.TryParse needs at least Major.Minor, so a stored value such as "2" makes
            ' this return False and the upgrade stop.
            Return Version.TryParse(strVersion, p_VersionBase)
        End If

    End Function

    ''' <summary> Lecture du numéro de Revision de la base </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function Lecture_Revision_Base() As Integer
        Dim Requete As String
        Dim strRevison As String
        Dim intRevision As Integer

        strRevison = String.Empty
        Requete = String.Format(GetphrLecture_Revision_Base, GetphrColonne_Valeur, GetphrNomTable, GetphrVariable_Revision_Base)
        If Me.ExecuteScalarScriptResult(Requete, strRevison) = False Then
            Return 0
        End If
        If Integer.TryParse(strRevison, intRevision) = False Then
            Return 0
        End If

        Return intRevision
    End Function

#End Region

End Class
