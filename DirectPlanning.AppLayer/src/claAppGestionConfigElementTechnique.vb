Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Configuration d'un élément technique (CONFIG_ELEMENT_TECHNIQUE, un par numéro) : son nom
    ''' et les titres de son code et de son libellé. Supprimer la configuration désactive
    ''' l'élément : ses valeurs, celles des tâches et la configuration des cadences, réglages et
    ''' temps de transition qui en dépendent partent avec elle.
    ''' </summary>
    Public Class claAppGestionConfigElementTechnique
        Inherits claAppGestionRoot

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
            Get
                Return CType(MyBase.Enregistrement, dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow)
            End Get
        End Property

        ''' <summary>
        ''' Vrai si l'élément technique n° p_intNumElement est configuré (il a un nom).
        ''' </summary>
        Public Function ContientElementTechnique(ByVal p_intNumElement As Integer) As Boolean
            Dim l_oConfig As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(p_intNumElement)
            Return l_oConfig IsNot Nothing AndAlso l_oConfig.RowState <> DataRowState.Deleted AndAlso f_Texte(l_oConfig("LABEL_ELEMENT_TECHNIQUE")).Trim.Length > 0
        End Function

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Charge la configuration du numéro donné ; False, sans message, s'il n'est pas configuré.
        ''' </summary>
        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            Dim l_oRow As DataRow = f_Trouver(p_tabCle)
            If l_oRow Is Nothing Then
                Decharger()
                Return False
            End If
            f_Normaliser(l_oRow)
            Return MyBase.Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Nouvelle configuration de l'élément n° p_tabParametres(0), active.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            p_oRow("NUM_ELEMENT_TECHNIQUE") = If(p_tabParametres.Length > 0, f_Entier(p_tabParametres(0)), 0)
            p_oRow("FLAG_ACTIF") = True
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Nom saisi (erreur 1), numéro positif et libre pour une nouvelle configuration
        ''' (erreur 2), nom distinct de celui des autres éléments (erreur 3).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                Dim l_strNom As String = f_Texte(Enregistrement("LABEL_ELEMENT_TECHNIQUE")).Trim
                If l_strNom.Length = 0 Then
                    p_intErreur = 1
                    f_Message("Le nom de l'élément technique doit être saisi.", MessageBoxIcon.Error)
                    Return False
                End If
                If Enregistrement.NUM_ELEMENT_TECHNIQUE <= 0 OrElse (EstNouveau AndAlso Table.Rows.Find(Enregistrement.NUM_ELEMENT_TECHNIQUE) IsNot Nothing) Then
                    p_intErreur = 2
                    f_Message("L'élément technique n° " & Enregistrement.NUM_ELEMENT_TECHNIQUE.ToString & " est déjà configuré.", MessageBoxIcon.Error)
                    Return False
                End If
                For Each l_oAutre As DataRow In f_Lignes(Table, "NUM_ELEMENT_TECHNIQUE <> " & Enregistrement.NUM_ELEMENT_TECHNIQUE.ToString)
                    If String.Compare(f_Texte(l_oAutre("LABEL_ELEMENT_TECHNIQUE")).Trim, l_strNom, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        p_intErreur = 3
                        f_Message("Un autre élément technique s'appelle déjà '" & l_strNom & "'.", MessageBoxIcon.Error)
                        Return False
                    End If
                Next
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Faux (avec un message) si l'élément ne peut pas être désactivé : des tâches portent
        ''' une de ses valeurs. Avec p_blnConfiguration, faux si des cadences, réglages ou temps
        ''' de transition en dépendent (la désactivation les effacerait).
        ''' </summary>
        Public Function Controle_Supprimer(Optional ByVal p_blnConfiguration As Boolean = False) As Boolean
            If Enregistrement Is Nothing Then Return True
            Dim l_intNum As Integer = Enregistrement.NUM_ELEMENT_TECHNIQUE
            If Not p_blnConfiguration Then
                Return f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE, f_Filtre("NUM_ELEMENT_TECHNIQUE", l_intNum) & " AND COD_ELEMENT_TECHNIQUE <> ''"), _
                                         "des tâches portent des valeurs de l'élément technique '" & f_Texte(Enregistrement("LABEL_ELEMENT_TECHNIQUE")) & "'")
            End If
            Dim l_intUsages As Integer = f_Nombre_Lignes(_oPlanning.dsMatriceTransition.MATRICE_TRANSITION, f_Filtre("NUM_ELEMENT_TECHNIQUE", l_intNum)) _
                                         + f_Nombre_Lignes(_oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE, f_Filtre("NUM_ELEMENT_TECHNIQUE", l_intNum) & " AND (FLAG_ACTIVE_MATRICE_TRANSITION = True OR FLAG_ACTIVE_DUREE_TRANSITION_FIXE = True)")
            For Each l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow In f_Lignes(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE, "")
                If claAppGestionActiviteRessource.Utilise_Element_Technique(l_oLien, l_intNum) Then l_intUsages += 1
            Next
            If l_intUsages = 0 Then Return True
            f_Message("Cet élément technique intervient dans des temps de réglage, cadences ou temps de transition.", MessageBoxIcon.Warning)
            Return False
        End Function

        ''' <summary>
        ''' Désactive l'élément : sa configuration, ses valeurs, les valeurs des tâches, ses temps
        ''' de transition, et les cadences et réglages qui en dépendent (ces compatibilités
        ''' reviennent sans imposition).
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_intNum As Integer = Enregistrement.NUM_ELEMENT_TECHNIQUE
            Dim l_strFiltre As String = f_Filtre("NUM_ELEMENT_TECHNIQUE", l_intNum)
            With _oPlanning
                For Each l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow In f_Lignes(.dsActiviteRessource.ACTIVITE_RESSOURCE, "")
                    If Not claAppGestionActiviteRessource.Utilise_Element_Technique(l_oLien, l_intNum) Then Continue For
                    Dim l_oGestion As New claAppGestionActiviteRessource(_oBag, _oPlanning)
                    If Not l_oGestion.Charger(l_oLien.COD_ACTIVITE, l_oLien.COD_RESSOURCE) Then Continue For
                    If f_Entier(l_oLien("TYPE_IMPOSITION_CADENCE")) >= claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1 Then l_oGestion.Change_Imposition_Cadence(claAppGestionActiviteRessource.cntTypeImpositionCadence_Aucune)
                    If f_Entier(l_oLien("TYPE_IMPOSITION_DUREE_REGLAGE")) >= claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_1 Then l_oGestion.Change_Imposition_Reglage(claAppGestionActiviteRessource.cntTypeImpositionReglage_Aucune)
                    f_Reporter_Ligne(l_oGestion.Enregistrement, .dsActivite.ACTIVITE_RESSOURCE)
                Next
                Dim l_strValeurs As String = f_Filtre("NUM_ELEMENT_TECHNIQUE_1", l_intNum) & " OR " & f_Filtre("NUM_ELEMENT_TECHNIQUE_2", l_intNum)
                f_Supprimer_Lignes(.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE, l_strValeurs)
                f_Supprimer_Lignes(.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE, l_strValeurs)
                f_Supprimer_Lignes(.dsMatriceTransition.MATRICE_TRANSITION, l_strFiltre)
                f_Supprimer_Lignes(.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE, l_strFiltre)
                f_Supprimer_Lignes(.dsTache.TACHE_ELEMENT_TECHNIQUE, l_strFiltre)
                f_Supprimer_Lignes(.dsElementTechnique.ELEMENT_TECHNIQUE, l_strFiltre)
            End With
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

    End Class

End Namespace
