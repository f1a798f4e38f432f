Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'un utilisateur du planning (SYS_USER) et de ses modes d'affichage et listes
    ''' paramétrables interdits. Supprimer un utilisateur le désactive ; l'administrateur
    ''' (identifiant 0) ne peut pas l'être.
    ''' </summary>
    Public Class claAppGestionUtilisateur
        Inherits claAppGestionRoot

#Region "Variables"

        ' Interdits demandés, appliqués par Enregistrer (l'utilisateur peut ne pas encore exister)
        Private _dicModesInterdits As New Dictionary(Of Integer, Boolean)
        ''' <summary>
        ''' Keyed by list identifier; True asks for the list to be forbidden and False for it to be
        ''' allowed again. Together with _dicModesInterdits, it holds only the requests made since
        ''' the last load or save.
        ''' </summary>
        Private _dicListesInterdites As New Dictionary(Of Integer, Boolean)

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsSysUser.SYS_USER
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsSysUser.SYS_USERRow
            Get
                Return CType(MyBase.Enregistrement, dsSysUser.SYS_USERRow)
            End Get
        End Property

#End Region

#Region "Chargement"

        Public Overloads Function Charger(ByVal p_intIdUser As Integer) As Boolean
            ' Pending requests are dropped on every load, so that choices made for the previously
            ' loaded user are never written under the new user's identifier.
            _dicModesInterdits.Clear()
            _dicListesInterdites.Clear()
            Return MyBase.Charger(p_intIdUser)
        End Function

        ''' <summary>
        ''' Prend l'enregistrement d'un utilisateur déjà lu (utilisateur courant).
        ''' </summary>
        Friend Sub Charger_Enregistrement(ByVal p_oRow As dsSysUser.SYS_USERRow)
            ' This is the same reset as in Charger, for a row that the caller already holds.
            _dicModesInterdits.Clear()
            _dicListesInterdites.Clear()
            f_Charger_Enregistrement(p_oRow)
        End Sub

        ''' <summary>
        ''' Nouvel utilisateur : identifiant suivant ; vierge, il est actif, en consultation, sans
        ''' privilège.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_oUser As dsSysUser.SYS_USERRow = CType(p_oRow, dsSysUser.SYS_USERRow)
            ' Une copie (Dupliquer) garde les droits de l'utilisateur copié (l'identifiant,
            ' auto-incrémenté, n'est jamais vide : c'est le login qui distingue la ligne vierge)
            Dim l_blnVierge As Boolean = l_oUser.IsNull("LOGIN")
            ' Compute skips deleted rows and returns DBNull on an empty table, which gives 1. For
            ' example, if the existing identifiers are 0, 3 and 7, the maximum is 7 and the new
            ' user gets 8.
            Dim l_oMax As Object = _oPlanning.dsSysUser.SYS_USER.Compute("MAX(ID_USER)", "")
            l_oUser.ID_USER = If(IsDBNull(l_oMax), 1, CInt(l_oMax) + 1)
            ' Defaults are set only for a blank row; a duplicated row keeps the access level,
            ' privileges and default display mode it was copied with.
            If l_blnVierge Then
                l_oUser.FLAG_ACTIF = True
                l_oUser.NIVEAU_ACCES_PLANNING = eNiveauAccesUtilisateur.Consultation
                l_oUser.PRIVILEGES = 0
                l_oUser.ID_MODE_AFFICHAGE_DEFAUT = 1
            End If
            ' Les zones non remplies (identifiant, nom...) sont vides, pour la fiche qui les affiche
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles et suppression"

        ''' <summary>
        ''' L'identifiant de connexion est obligatoire (erreur 1) et unique parmi les
        ''' utilisateurs actifs (erreur 2).
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            ' Trimming makes a login made only of spaces count as missing.
            If Enregistrement.IsLOGINNull OrElse Enregistrement.LOGIN.Trim.Length = 0 Then
                p_intErreur = 1
                f_Message("L'identifiant de connexion doit être saisi.", MessageBoxIcon.Error)
                Return False
            End If
            ' CurrentRows leaves deleted rows out. The user being checked is skipped by its
            ' identifier, and a null FLAG_ACTIF counts as active. Logins are compared trimmed and
            ' case-insensitively, so " Admin" clashes with "admin".
            For Each l_oAutre As dsSysUser.SYS_USERRow In _oPlanning.dsSysUser.SYS_USER.Select("", "", DataViewRowState.CurrentRows)
                If l_oAutre.ID_USER = Enregistrement.ID_USER Then Continue For
                If Not l_oAutre.IsFLAG_ACTIFNull AndAlso Not l_oAutre.FLAG_ACTIF Then Continue For
                If Not l_oAutre.IsLOGINNull AndAlso String.Compare(l_oAutre.LOGIN.Trim, Enregistrement.LOGIN.Trim, StringComparison.OrdinalIgnoreCase) = 0 Then
                    p_intErreur = 2
                    f_Message("L'identifiant de connexion '" & Enregistrement.LOGIN & "' est déjà utilisé.", MessageBoxIcon.Error)
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Désactive l'utilisateur (son historique reste attaché à son identifiant).
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing Then Return False
            ' Identifier 0 is refused before any change, so the admin row always stays active.
            If Enregistrement.ID_USER = 0 Then
                f_Message("Il n'est pas possible de désactiver l'utilisateur < admin >.", MessageBoxIcon.Exclamation)
                Return False
            End If
            ' The row is kept and only flagged inactive, so links that other rows hold to this
            ' identifier stay valid. Inactive users are also skipped by the login uniqueness
            ' check.
            Enregistrement.FLAG_ACTIF = False
            Return True
        End Function

        ''' <summary>
        ''' Enregistre l'utilisateur puis ses modes d'affichage et listes interdits.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            ' The user row is saved first, so the child rows added below reference a row whose
            ' identifier is already set.
            If Not MyBase.Enregistrer() Then Return False
            Dim l_intId As Integer = Enregistrement.ID_USER
            With _oPlanning.dsSysUser
                ' Each pending entry is compared with the stored rows. True with no row adds one,
                ' False with a row deletes it, and any other pair changes nothing. For example,
                ' Ajoute_Mode_Affichage_Interdit(5) followed by
                ' Supprime_Mode_Affichage_Interdit(5) leaves False, so no row is added when none
                ' existed.
                For Each l_oPaire As KeyValuePair(Of Integer, Boolean) In _dicModesInterdits
                    Dim l_oRow As dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDITRow = .SYS_USER_MODE_AFFICHAGE_INTERDIT.FindByID_USERID_MODE_AFFICHAGE(l_intId, l_oPaire.Key)
                    If l_oPaire.Value AndAlso l_oRow Is Nothing Then
                        .SYS_USER_MODE_AFFICHAGE_INTERDIT.AddSYS_USER_MODE_AFFICHAGE_INTERDITRow(Enregistrement, l_oPaire.Key)
                    ElseIf Not l_oPaire.Value AndAlso l_oRow IsNot Nothing Then
                        l_oRow.Delete()
                    End If
                Next
                For Each l_oPaire As KeyValuePair(Of Integer, Boolean) In _dicListesInterdites
                    Dim l_oRow As dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDITRow = .SYS_USER_LISTE_PARAMETRABLE_INTERDIT.FindByID_USERID_LISTE_PARAMETRABLE(l_intId, l_oPaire.Key)
                    If l_oPaire.Value AndAlso l_oRow Is Nothing Then
                        .SYS_USER_LISTE_PARAMETRABLE_INTERDIT.AddSYS_USER_LISTE_PARAMETRABLE_INTERDITRow(Enregistrement, l_oPaire.Key)
                    ElseIf Not l_oPaire.Value AndAlso l_oRow IsNot Nothing Then
                        l_oRow.Delete()
                    End If
                Next
            End With
            ' After the requests are applied, the pending set is emptied, so a later save only
            ' acts on new requests.
            _dicModesInterdits.Clear()
            _dicListesInterdites.Clear()
            Return True
        End Function

#End Region

#Region "Interdits"

        ''' <summary>
        ''' This reads only the rows stored in the dataset. Requests still waiting in the
        ''' dictionaries do not appear here until Enregistrer has run.
        ''' </summary>
        Public Function GetListeModeAffichagesInterdit() As dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDITRow()
            Return CType(_oPlanning.dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDIT.Select("ID_USER = " & Enregistrement.ID_USER.ToString, "", DataViewRowState.CurrentRows), dsSysUser.SYS_USER_MODE_AFFICHAGE_INTERDITRow())
        End Function

        Public Function GetListeListeParamInterdits() As dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDITRow()
            Return CType(_oPlanning.dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDIT.Select("ID_USER = " & Enregistrement.ID_USER.ToString, "", DataViewRowState.CurrentRows), dsSysUser.SYS_USER_LISTE_PARAMETRABLE_INTERDITRow())
        End Function

        ''' <summary>
        ''' Writing by key replaces any earlier request for the same mode, so only the last call
        ''' before Enregistrer counts.
        ''' </summary>
        Public Sub Ajoute_Mode_Affichage_Interdit(ByVal p_intIdMode As Integer)
            _dicModesInterdits(p_intIdMode) = True
        End Sub

        ''' <summary>
        ''' False is recorded rather than the key being removed, because an existing forbidden row
        ''' can only be deleted when the entry is present with False.
        ''' </summary>
        Public Sub Supprime_Mode_Affichage_Interdit(ByVal p_intIdMode As Integer)
            _dicModesInterdits(p_intIdMode) = False
        End Sub

        Public Sub Ajouter_Liste_Param_Interdit(ByVal p_intIdListe As Integer)
            ' Repeated calls for the same list keep a single entry, so Enregistrer never adds
            ' duplicate rows.
            _dicListesInterdites(p_intIdListe) = True
        End Sub

        Public Sub Supprimer_Liste_Param_Interdit(ByVal p_intIdListe As Integer)
            ' As for display modes, the row is deleted only at Enregistrer, and only if it exists.
            _dicListesInterdites(p_intIdListe) = False
        End Sub

#End Region

    End Class

End Namespace
