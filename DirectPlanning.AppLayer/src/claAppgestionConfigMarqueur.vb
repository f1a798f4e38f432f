Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Configuration d'un marqueur de tâche (CONFIG_MARQUEUR, numéros 1 à 10) : type (1 simple,
    ''' 2 multi-état, 3 multi-état avec réception d'un élément), libellés, couleurs et motifs de
    ''' ses états, visuel inactif, alerte et portée. Un marqueur désactivé ou supprimé quitte les
    ''' tâches ; un changement de type (ChangementType) efface ce que les tâches en portaient.
    ''' </summary>
    Public Class claAppgestionConfigMarqueur
        Inherits claAppGestionRoot

#Region "Variables"

        Private Const cst_MAX_MARQUEUR As Integer = 10
        Private _blnChangementType As Boolean

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsConfigMarqueur.CONFIG_MARQUEURRow
            Get
                Return CType(MyBase.Enregistrement, dsConfigMarqueur.CONFIG_MARQUEURRow)
            End Get
        End Property

        ''' <summary>
        ''' Le marqueur chargé est actif.
        ''' </summary>
        Public Function EstActif() As Boolean
            Return Enregistrement IsNot Nothing AndAlso Not Enregistrement.IsFLAG_ACTIFNull AndAlso Enregistrement.FLAG_ACTIF
        End Function

        ''' <summary>
        ''' Le type du marqueur change : à l'enregistrement, ce que les tâches portaient de ce
        ''' marqueur est effacé.
        ''' </summary>
        Public Property ChangementType() As Boolean
            Get
                Return _blnChangementType
            End Get
            Set(ByVal value As Boolean)
                _blnChangementType = value
            End Set
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        Public Overrides Sub Decharger()
            MyBase.Decharger()
            _blnChangementType = False
        End Sub

        ''' <summary>
        ''' Nouveau marqueur n° p_tabParametres(0) : simple, inactif (la fiche l'active en le
        ''' nommant), sans libellé.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            p_oRow("NUM_MARQUEUR") = If(p_tabParametres.Length > 0, f_Entier(p_tabParametres(0)), 0)
            p_oRow("TYPE_MARQUEUR") = CInt(eTypeMarqueur.marqueur_simple)
            p_oRow("FLAG_ACTIF") = False
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Rien à contrôler sans marqueur chargé ; sinon numéro de 1 à 10 (erreur 1), type de 1
        ''' à 3 (erreur 2) et libellé saisi pour un marqueur actif (erreur 3).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement Is Nothing Then Return True
            If Enregistrement.NUM_MARQUEUR < 1 OrElse Enregistrement.NUM_MARQUEUR > cst_MAX_MARQUEUR Then
                p_intErreur = 1
                f_Message("Le numéro de marqueur doit être compris entre 1 et " & cst_MAX_MARQUEUR.ToString & ".", MessageBoxIcon.Error)
                Return False
            End If
            If f_Entier(Enregistrement("TYPE_MARQUEUR")) < 1 OrElse f_Entier(Enregistrement("TYPE_MARQUEUR")) > 3 Then
                p_intErreur = 2
                f_Message("Le type du marqueur est inconnu.", MessageBoxIcon.Error)
                Return False
            End If
            If EstActif() AndAlso f_Texte(Enregistrement("LABEL_MARQUEUR")).Trim.Length = 0 Then
                p_intErreur = 3
                f_Message("Le libellé du marqueur doit être saisi.", MessageBoxIcon.Error)
                Return False
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Enregistre le marqueur ; après un changement de type, ou s'il est inactif, les tâches
        ''' ne le portent plus.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            Dim l_oMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow = Enregistrement
            If Not MyBase.Enregistrer() OrElse l_oMarqueur Is Nothing Then Return False
            If _blnChangementType OrElse Not EstActif() Then f_Retirer_Des_Taches(l_oMarqueur.NUM_MARQUEUR)
            _blnChangementType = False
            Return True
        End Function

        ''' <summary>
        ''' Désactive le marqueur chargé (il n'est plus proposé ni affiché).
        ''' </summary>
        Public Sub Desactive()
            If Enregistrement IsNot Nothing Then Enregistrement.FLAG_ACTIF = False
        End Sub

        ''' <summary>
        ''' Supprime la configuration du marqueur (un marqueur en création est oublié) : les
        ''' tâches ne le portent plus et les modes d'affichage ne l'affichent plus.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_intNum As Integer = Enregistrement.NUM_MARQUEUR
            If Not EstNouveau Then
                f_Retirer_Des_Taches(l_intNum)
                For Each l_oMode As dsModeAffichage.MODE_AFFICHAGERow In f_Lignes(_oPlanning.dsModeAffichage.MODE_AFFICHAGE, "")
                    If l_oMode.AFFICHE_MARQUEUR(l_intNum) Then l_oMode.AFFICHE_MARQUEUR(l_intNum) = False
                Next
                Enregistrement.Delete()
            End If
            Decharger()
            Return True
        End Function

        Private Sub f_Retirer_Des_Taches(ByVal p_intNumMarqueur As Integer)
            f_Supprimer_Lignes(_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR, f_Filtre("NUM_MARQUEUR", p_intNumMarqueur))
        End Sub

#End Region

    End Class

End Namespace
