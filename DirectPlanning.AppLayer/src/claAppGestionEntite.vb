Imports CalreVo.Controls

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une valeur d'une entité (table ENTITE, clé numéro de l'entité + code) : code
    ''' unique dans l'entité, libellé obligatoire, codes des entités liées (1 à 9) et données des
    ''' zones paramétrables. Une valeur qu'une tâche porte ou qu'une autre valeur lie ne peut pas
    ''' être supprimée ; Purger supprime une valeur inutilisée et, en cascade, celles qu'elle liait
    ''' et qui deviennent inutilisées.
    ''' </summary>
    Public Class claAppGestionEntite
        Inherits claAppGestionRoot

#Region "Variables"

        ' Numéro de l'entité dont Action_Gestion_Couleur colore les valeurs
        Private _intNumCouleur As Integer
        Private _oConfigEntite As claAppGestionConfigEntite

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
            _oConfigEntite = New claAppGestionConfigEntite(p_oBag, p_oPlanning)
            _oConfigEntite.Lecture_Seule = True
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsEntite.ENTITE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsEntite.ENTITERow
            Get
                Return CType(MyBase.Enregistrement, dsEntite.ENTITERow)
            End Get
        End Property

        Public ReadOnly Property Code() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return Enregistrement.COD_ENTITE
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return f_Texte(Enregistrement("LIB_ENTITE"))
            End Get
        End Property

        ''' <summary>
        ''' Configuration de l'entité de la valeur chargée.
        ''' </summary>
        Public ReadOnly Property ConfigEntite() As claAppGestionConfigEntite
            Get
                If Enregistrement IsNot Nothing AndAlso (Not _oConfigEntite.EstCharger OrElse _oConfigEntite.Enregistrement.NUM_ENTITE <> Enregistrement.NUM_ENTITE) Then
                    _oConfigEntite.Charger(Enregistrement.NUM_ENTITE)
                End If
                Return _oConfigEntite
            End Get
        End Property

        ''' <summary>
        ''' Code de la valeur de l'entité n° p_intNumEntite liée à la valeur chargée (son libellé
        ''' suit).
        ''' </summary>
        Public Property Code_Entite_Liee(ByVal p_intNumEntite As Integer) As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return Enregistrement.COD_ENTITE_LIEE(p_intNumEntite)
            End Get
            Set(ByVal value As String)
                If Enregistrement IsNot Nothing Then Enregistrement.COD_ENTITE_LIEE(p_intNumEntite) = If(value, String.Empty)
            End Set
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Copie de la valeur (numéro, code), chargée d'abord si ce n'est pas déjà elle.
        ''' </summary>
        Public Overrides Function Dupliquer(ByVal ParamArray p_tabParametres() As Object) As Boolean
            If p_tabParametres.Length >= 2 AndAlso Not f_Charger_Cle(New Object() {p_tabParametres(0), p_tabParametres(1)}) Then Return False
            Return MyBase.Dupliquer(p_tabParametres)
        End Function

        ''' <summary>
        ''' Nouvelle valeur (numéro, code) : couleur libre suivante si le registre l'attribue
        ''' automatiquement pour cette entité, blanche sinon.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            Dim l_blnVierge As Boolean = p_oRow.IsNull("COD_ENTITE")
            MyBase.f_Initialiser_Nouveau(p_oRow, p_tabParametres)
            If l_blnVierge Then p_oRow("COULEUR") = f_Couleur_Nouvelle(SysRegistre.eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE, f_Entier(p_oRow("NUM_ENTITE")) - 1)
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Entité configurée et code saisi, unique dans l'entité (erreur 1), libellé saisi
        ''' (erreur 2), entités liées existantes (erreur 3).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                Dim l_intNum As Integer = Enregistrement.NUM_ENTITE
                Dim l_strCode As String = f_Texte(Enregistrement("COD_ENTITE")).Trim
                If _oPlanning.dsConfigEntite.CONFIG_ENTITE.FindByNUM_ENTITE(l_intNum) Is Nothing Then
                    p_intErreur = 1
                    f_Message("L'entité n° " & l_intNum.ToString & " n'est pas configurée.", MessageBoxIcon.Error)
                    Return False
                End If
                If l_strCode.Length = 0 OrElse (EstNouveau AndAlso Table.Rows.Find(New Object() {l_intNum, l_strCode}) IsNot Nothing) Then
                    p_intErreur = 1
                    f_Message(If(l_strCode.Length = 0, "Le code doit être saisi.", "Le code '" & l_strCode & "' existe déjà."), MessageBoxIcon.Error)
                    Return False
                End If
                If Libelle.Trim.Length = 0 Then
                    p_intErreur = 2
                    f_Message("Le libellé doit être saisi.", MessageBoxIcon.Error)
                    Return False
                End If
                For l_intLiee As Integer = 1 To 9
                    Dim l_strLiee As String = Code_Entite_Liee(l_intLiee)
                    If l_strLiee.Length > 0 AndAlso _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(l_intLiee, l_strLiee) Is Nothing Then
                        p_intErreur = 3
                        f_Message("La valeur liée '" & l_strLiee & "' de l'entité n° " & l_intLiee.ToString & " n'existe pas.", MessageBoxIcon.Error)
                        Return False
                    End If
                Next
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Enregistre la valeur ; les valeurs qui la lient reprennent son libellé.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            Dim l_oEntite As dsEntite.ENTITERow = Enregistrement
            If Not MyBase.Enregistrer() OrElse l_oEntite Is Nothing Then Return False
            If l_oEntite.NUM_ENTITE <= 9 Then
                For Each l_oLiante As dsEntite.ENTITERow In f_Lignes(Table, f_Filtre("COD_ENTITE_LIEE_" & l_oEntite.NUM_ENTITE.ToString, l_oEntite.COD_ENTITE))
                    If f_Texte(l_oLiante("SUP_LIB_ENTITE_" & l_oEntite.NUM_ENTITE.ToString)) <> Libelle Then l_oLiante("SUP_LIB_ENTITE_" & l_oEntite.NUM_ENTITE.ToString) = Libelle
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Supprime la valeur après confirmation, sauf si une tâche la porte ou si une autre
        ''' valeur la lie.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strCode As String = Enregistrement.COD_ENTITE
            If Not f_Controler_Usage(f_Nombre_Taches(Enregistrement), "des tâches portent la valeur '" & l_strCode & "'") Then Return False
            If Not f_Controler_Usage(f_Nombre_Liantes(Enregistrement), "d'autres valeurs sont liées à '" & l_strCode & "'") Then Return False
            If Not f_Confirmer("Voulez-vous supprimer la valeur '" & l_strCode & " - " & Libelle & "' ?") Then Return False
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Supprime la valeur chargée si aucune tâche ni aucune autre valeur ne l'utilise, puis,
        ''' en cascade, les valeurs qu'elle liait devenues inutilisées. Rend le nombre de valeurs
        ''' supprimées par numéro d'entité.
        ''' </summary>
        Public Function Purger() As SortedList(Of Integer, Integer)
            Dim l_colSupprimees As New SortedList(Of Integer, Integer)
            If Enregistrement IsNot Nothing AndAlso Not EstNouveau AndAlso Not Lecture_Seule Then
                Dim l_oEntite As dsEntite.ENTITERow = Enregistrement
                Decharger()
                f_Purger(l_oEntite, l_colSupprimees)
            End If
            Return l_colSupprimees
        End Function

        Private Sub f_Purger(ByVal p_oEntite As dsEntite.ENTITERow, ByVal p_colSupprimees As SortedList(Of Integer, Integer))
            If p_oEntite Is Nothing OrElse p_oEntite.RowState = DataRowState.Deleted Then Exit Sub
            If f_Nombre_Taches(p_oEntite) > 0 OrElse f_Nombre_Liantes(p_oEntite) > 0 Then Exit Sub
            Dim l_colLiees As New List(Of dsEntite.ENTITERow)
            For l_intLiee As Integer = 1 To 9
                Dim l_oLiee As dsEntite.ENTITERow = _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(l_intLiee, p_oEntite.COD_ENTITE_LIEE(l_intLiee))
                If l_oLiee IsNot Nothing AndAlso l_oLiee IsNot p_oEntite Then l_colLiees.Add(l_oLiee)
            Next
            Dim l_intNum As Integer = p_oEntite.NUM_ENTITE
            p_oEntite.Delete()
            p_colSupprimees(l_intNum) = If(p_colSupprimees.ContainsKey(l_intNum), p_colSupprimees(l_intNum), 0) + 1
            For Each l_oLiee As dsEntite.ENTITERow In l_colLiees
                f_Purger(l_oLiee, p_colSupprimees)
            Next
        End Sub

        ''' <summary>
        ''' Tâches qui portent la valeur (COD_ENTITE_n de la tâche).
        ''' </summary>
        Private Function f_Nombre_Taches(ByVal p_oEntite As dsEntite.ENTITERow) As Integer
            Return f_Nombre_Lignes(_oPlanning.dsTache.TACHE, f_Filtre("COD_ENTITE_" & p_oEntite.NUM_ENTITE.ToString, p_oEntite.COD_ENTITE))
        End Function

        ''' <summary>
        ''' Autres valeurs liées à celle-ci.
        ''' </summary>
        Private Function f_Nombre_Liantes(ByVal p_oEntite As dsEntite.ENTITERow) As Integer
            If p_oEntite.NUM_ENTITE > 9 Then Return 0
            Return f_Nombre_Lignes(Table, f_Filtre("COD_ENTITE_LIEE_" & p_oEntite.NUM_ENTITE.ToString, p_oEntite.COD_ENTITE))
        End Function

#End Region

#Region "Couleurs"

        ''' <summary>
        ''' Couleurs des valeurs de l'entité n° p_intNumEntite.
        ''' </summary>
        Public Overloads Function Action_Gestion_Couleur(ByVal p_intNumEntite As Integer, ByVal p_eTypeAction As VSDBListeCouleur.eTypeActionCouleur) As Boolean
            _intNumCouleur = p_intNumEntite
            Return f_Gestion_Couleur_Liste(p_eTypeAction)
        End Function

        Protected Overrides Function f_Filtre_Couleur() As String
            Return f_Filtre("NUM_ENTITE", _intNumCouleur)
        End Function

#End Region

    End Class

End Namespace
