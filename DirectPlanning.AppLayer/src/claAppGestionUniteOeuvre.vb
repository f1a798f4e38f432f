Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une unité d'oeuvre (table UNITE_OEUVRE) : code unique, libellé obligatoire,
    ''' recopie dans les unités d'oeuvre de dsRessource et de dsActivite. Une unité qu'une machine
    ''' ou une opération utilise ne peut pas être supprimée.
    ''' </summary>
    Public Class claAppGestionUniteOeuvre
        Inherits claAppGestionRoot

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsUniteOeuvre.UNITE_OEUVRE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsUniteOeuvre.UNITE_OEUVRERow
            Get
                Return CType(MyBase.Enregistrement, dsUniteOeuvre.UNITE_OEUVRERow)
            End Get
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Nouvelle unité : code donné, couleur libre suivante (si le registre le demande), dernière de la liste.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            If p_oRow.IsNull("COULEUR") OrElse p_oRow.IsNull("COD_UNITE_OEUVRE") Then p_oRow("COULEUR") = f_Couleur_Nouvelle(SysRegistre.eCleSysRegistre_AttibutionCouleur.AttributionCouleur_UniteOeuvre)
            p_oRow("COD_UNITE_OEUVRE") = If(p_tabParametres.Length > 0, f_Texte(p_tabParametres(0)), String.Empty)
            p_oRow("ORDRE") = f_Ordre_Suivant(Table)
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Code saisi et unique (erreur eLotControle.Radical), libellé saisi
        ''' (eLotControle.Lib_Long).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing AndAlso Not f_Controler_Code_Libelle("COD_UNITE_OEUVRE", "LIB_UNITE_OEUVRE", eLotControle.Radical, eLotControle.Lib_Long, p_intErreur) Then Return False
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Enregistre l'unité et la reporte dans dsRessource et dsActivite.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            Dim l_oUnite As dsUniteOeuvre.UNITE_OEUVRERow = Enregistrement
            If Not MyBase.Enregistrer() OrElse l_oUnite Is Nothing OrElse l_oUnite.RowState = DataRowState.Deleted Then Return False
            f_Reporter_Ligne(l_oUnite, _oPlanning.dsRessource.UNITE_OEUVRE)
            f_Reporter_Ligne(l_oUnite, _oPlanning.dsActivite.UNITE_OEUVRE)
            Return True
        End Function

        ''' <summary>
        ''' Supprime l'unité après confirmation, sauf si une machine ou une opération l'utilise.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strCode As String = Enregistrement.COD_UNITE_OEUVRE
            Dim l_strFiltre As String = f_Filtre("COD_UNITE_OEUVRE", l_strCode)
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsRessource.RESSOURCE, l_strFiltre), "des machines utilisent l'unité d'oeuvre '" & l_strCode & "'") Then Return False
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsActivite.ACTIVITE, l_strFiltre), "des opérations utilisent l'unité d'oeuvre '" & l_strCode & "'") Then Return False
            If Not f_Confirmer("Voulez-vous supprimer l'unité d'oeuvre '" & l_strCode & " - " & f_Texte(Enregistrement("LIB_UNITE_OEUVRE")) & "' ?") Then Return False

            f_Retirer_Ligne(_oPlanning.dsRessource.UNITE_OEUVRE, l_strCode)
            f_Retirer_Ligne(_oPlanning.dsActivite.UNITE_OEUVRE, l_strCode)
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

    End Class

End Namespace
