Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une section (groupe de ressources, table GROUPE_RESSOURCE) : code unique,
    ''' libellé obligatoire, recopie dans la table des sections de dsRessource. Une section qui
    ''' contient des machines ou que des tâches utilisent ne peut pas être supprimée.
    ''' </summary>
    Public Class claAppGestionGroupeRessource
        Inherits claAppGestionRoot

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsGroupeRessource.GROUPE_RESSOURCERow
            Get
                Return CType(MyBase.Enregistrement, dsGroupeRessource.GROUPE_RESSOURCERow)
            End Get
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Nouvelle section : code donné, couleur libre suivante, dernière de la liste.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            If p_oRow.IsNull("COULEUR") OrElse p_oRow.IsNull("COD_GROUPE_RESSOURCE") Then p_oRow("COULEUR") = Get_Couleur_Suivante().ToArgb
            p_oRow("COD_GROUPE_RESSOURCE") = If(p_tabParametres.Length > 0, f_Texte(p_tabParametres(0)), String.Empty)
            p_oRow("ORDRE") = f_Ordre_Suivant(Table)
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Code saisi et unique (erreur 1), libellé saisi (erreur 2).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing AndAlso Not f_Controler_Code_Libelle("COD_GROUPE_RESSOURCE", "LIB_GROUPE_RESSOURCE", 1, 2, p_intErreur) Then Return False
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Enregistre la section et la reporte dans les sections de dsRessource ; les machines
        ''' de la section reprennent son libellé.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            Dim l_oGroupe As dsGroupeRessource.GROUPE_RESSOURCERow = Enregistrement
            If Not MyBase.Enregistrer() OrElse l_oGroupe Is Nothing OrElse l_oGroupe.RowState = DataRowState.Deleted Then Return False
            f_Reporter_Ligne(l_oGroupe, _oPlanning.dsRessource.GROUPE_RESSOURCE)
            For Each l_oRessource As dsRessource.RESSOURCERow In f_Lignes(_oPlanning.dsRessource.RESSOURCE, f_Filtre("COD_GROUPE_RESSOURCE", l_oGroupe.COD_GROUPE_RESSOURCE))
                If f_Texte(l_oRessource("SUP_LIB_GROUPE")) <> l_oGroupe.LIB_GROUPE_RESSOURCE Then l_oRessource.SUP_LIB_GROUPE = l_oGroupe.LIB_GROUPE_RESSOURCE
            Next
            Return True
        End Function

        ''' <summary>
        ''' Supprime la section après confirmation, sauf si des machines ou des tâches
        ''' l'utilisent ; elle quitte aussi dsRessource et les modes d'affichage.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strCode As String = Enregistrement.COD_GROUPE_RESSOURCE
            Dim l_strFiltre As String = f_Filtre("COD_GROUPE_RESSOURCE", l_strCode)
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsRessource.RESSOURCE, l_strFiltre), "des machines appartiennent à la section '" & l_strCode & "'") Then Return False
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsTache.TACHE, l_strFiltre), "des tâches utilisent la section '" & l_strCode & "'") Then Return False
            If Not f_Confirmer("Voulez-vous supprimer la section '" & l_strCode & " - " & f_Texte(Enregistrement("LIB_GROUPE_RESSOURCE")) & "' ?") Then Return False

            f_Retirer_Ligne(_oPlanning.dsRessource.GROUPE_RESSOURCE, l_strCode)
            f_Supprimer_Lignes(_oPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCE, _
                               f_Filtre("TYPE_GROUPE_OU_RESSOURCE", CInt(ePorteeRessource.Groupe)) & " AND " & f_Filtre("COD_GROUPE_OU_RESSOURCE", l_strCode))
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

    End Class

End Namespace
