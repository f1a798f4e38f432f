Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'un lien entre deux tâches (table LIEN) : la tâche destination suit la tâche
    ''' source, décalée de DUREE_LIEN minutes (négatif : chevauchement). Un lien ne relie pas une
    ''' tâche à elle-même, n'existe qu'une fois et ne ferme pas de cycle.
    ''' </summary>
    Public Class claAppGestionLien
        Inherits claAppGestionRoot

#Region "Enumérations"

        ''' <summary>Résultat de la validation d'un lien.</summary>
        Public Enum eRetour
            ''' <summary>
            ''' Values start at 1. f_Lien_Possible writes one only when it refuses a link, so on
            ''' success p_intErreur keeps whatever the caller passed in.
            ''' </summary>
            ePAS_DE_MODIFICATION = 1
            eERREUR_DONNEE_OBLIGATOIRE = 2
            eLIEN_EXISTANT = 3
            eBOUCLE = 4
        End Enum

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Table et enregistrement"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsLien.LIEN
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsLien.LIENRow
            Get
                Return CType(MyBase.Enregistrement, dsLien.LIENRow)
            End Get
        End Property

        ''' <summary>
        ''' This needs a loaded link, because Enregistrement is read without a Nothing check.
        ''' Identifiant_Destination has the same need.
        ''' </summary>
        Public ReadOnly Property Identifiant_Source() As Integer
            Get
                Return Enregistrement.ID_TACHE_SOURCE
            End Get
        End Property

        Public ReadOnly Property Identifiant_Destination() As Integer
            Get
                Return Enregistrement.ID_TACHE_DESTINATION
            End Get
        End Property

#End Region

#Region "Création"

        ''' <summary>
        ''' Prépare le lien p_tabParametres(0) -> p_tabParametres(1) de type p_tabParametres(2),
        ''' sans décalage ; refusé (False et message) si le lien est impossible.
        ''' </summary>
        Public Overrides Function Ajouter(ByVal ParamArray p_tabParametres() As Object) As Boolean
            ' Unloading comes first, so a refused link leaves no record loaded, not the previous
            ' one.
            Decharger()
            If p_tabParametres Is Nothing OrElse p_tabParametres.Length < 3 Then
                f_Message("Le lien doit désigner une tâche source, une tâche destination et un type.", MessageBoxIcon.Error)
                Return False
            End If
            ' The parameters are read positionally as source, destination and type. CInt throws on
            ' values that cannot convert, before any check runs.
            Dim l_intSource As Integer = CInt(p_tabParametres(0))
            Dim l_intDestination As Integer = CInt(p_tabParametres(1))
            Dim l_intType As Integer = CInt(p_tabParametres(2))
            Dim l_intErreur As Integer
            ' True marks the link as new, so the duplicate and cycle checks run. The error code is
            ' dropped here, and the shown message is the only report.
            If Not f_Lien_Possible(l_intSource, l_intDestination, l_intType, True, l_intErreur) Then Return False
            Dim l_oLien As dsLien.LIENRow = _oPlanning.dsLien.LIEN.InitNewRow(l_intSource, l_intDestination, l_intType)
            ' A zero offset means the destination follows the source with neither gap nor overlap.
            l_oLien.DUREE_LIEN = 0
            f_Charger_Enregistrement(l_oLien)
            Return True
        End Function

        ''' <summary>
        ''' Contrôles d'un lien : tâches existantes et distinctes, lien unique, pas de cycle.
        ''' </summary>
        Private Function f_Lien_Possible(ByVal p_intSource As Integer, ByVal p_intDestination As Integer, ByVal p_intType As Integer, _
                                         ByVal p_blnNouveau As Boolean, ByRef p_intErreur As Integer) As Boolean
            ' Existence is checked first, so a missing task is reported as
            ' eERREUR_DONNEE_OBLIGATOIRE even when source equals destination. The later checks
            ' only see real task IDs.
            If _oPlanning.dsTache.TACHE.FindByID_TACHE(p_intSource) Is Nothing OrElse _oPlanning.dsTache.TACHE.FindByID_TACHE(p_intDestination) Is Nothing Then
                p_intErreur = eRetour.eERREUR_DONNEE_OBLIGATOIRE
                f_Message("Un lien doit relier deux tâches existantes.", MessageBoxIcon.Error)
                Return False
            End If
            ' A self-link is reported with eBOUCLE, the same code as a cycle.
            If p_intSource = p_intDestination Then
                p_intErreur = eRetour.eBOUCLE
                f_Message("Une tâche ne peut pas être liée à elle-même.", MessageBoxIcon.Error)
                Return False
            End If
            ' A stored link gets only the two checks above. Its own key would make the duplicate
            ' lookup succeed.
            If Not p_blnNouveau Then Return True
            ' The key includes TYPE_LIEN, so the same two tasks may be linked again with another
            ' type.
            If _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCEID_TACHE_DESTINATIONTYPE_LIEN(p_intSource, p_intDestination, p_intType) IsNot Nothing Then
                p_intErreur = eRetour.eLIEN_EXISTANT
                f_Message("Les tâches " & p_intSource.ToString & " et " & p_intDestination.ToString & " sont déjà liées.", MessageBoxIcon.Error)
                Return False
            End If
            ' Source to destination closes a cycle exactly when source is already reachable from
            ' destination. Example: with links 1→2 and 2→3, adding 3→1 calls f_Atteint(1, 3),
            ' which walks 1, 2, 3 and refuses the link.
            If f_Atteint(p_intDestination, p_intSource) Then
                p_intErreur = eRetour.eBOUCLE
                f_Message("Ce lien fermerait un cycle : la tâche " & p_intSource.ToString & " suit déjà la tâche " & p_intDestination.ToString & ".", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Vrai si p_intCible suit p_intDepart par une suite de liens.
        ''' </summary>
        Private Function f_Atteint(ByVal p_intDepart As Integer, ByVal p_intCible As Integer) As Boolean
            ' This is a depth-first walk with an explicit stack. The set expands each task once,
            ' so shared branches terminate.
            Dim l_colVues As New HashSet(Of Integer)
            Dim l_colAVoir As New Stack(Of Integer)
            l_colAVoir.Push(p_intDepart)
            Do While l_colAVoir.Count > 0
                Dim l_intTache As Integer = l_colAVoir.Pop()
                ' The target is tested before the visited check, so reaching it by any path
                ' returns at once.
                If l_intTache = p_intCible Then Return True
                ' HashSet.Add returns False for a task already expanded, which skips it.
                If Not l_colVues.Add(l_intTache) Then Continue Do
                ' Every link leaving the task pushes its destination, whatever its type.
                For Each l_oLien As dsLien.LIENRow In _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCE(l_intTache)
                    l_colAVoir.Push(l_oLien.ID_TACHE_DESTINATION)
                Next
            Loop
            Return False
        End Function

#End Region

#Region "Validation"

        ''' <summary>
        ''' This re-runs the same checks on the loaded row. EstNouveau decides whether the duplicate
        ''' and cycle tests apply.
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            With Enregistrement
                Return f_Lien_Possible(.ID_TACHE_SOURCE, .ID_TACHE_DESTINATION, .TYPE_LIEN, EstNouveau, p_intErreur)
            End With
        End Function

#End Region

    End Class

End Namespace
