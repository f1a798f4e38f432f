Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base des valeurs d'une compatibilité opération / machine qui dépendent d'un ou deux
    ''' éléments techniques (coefficients de cadence, durées de réglage) : une ligne par couple de
    ''' codes d'éléments (COD_ACTIVITE, COD_RESSOURCE, NUM/COD_ELEMENT_TECHNIQUE_1 et _2 ; le
    ''' second élément vaut 0 / "" quand un seul élément compte). Charger(opération, machine)
    ''' prend toutes les lignes de la compatibilité (Enregistrements) ; Charger(code 1, numéro 1,
    ''' code 2, numéro 2) une seule d'entre elles (Enregistrement).
    ''' </summary>
    Public MustInherit Class claAppGestionActiviteRessourceElements
        Inherits claAppGestionRoot

#Region "Variables"

        Private _strCodeActivite As String = String.Empty
        Private _strCodeRessource As String = String.Empty
        Private _tabLignes() As DataRow = New DataRow() {}

#End Region

#Region "Constructeur"

        Protected Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "A définir par les classes dérivées"

        ''' <summary>
        ''' Colonne de la valeur portée par chaque ligne (COEFF_CADENCE, DUREE_REGLAGE).
        ''' </summary>
        Protected MustOverride ReadOnly Property Colonne_Valeur() As String

        ''' <summary>
        ''' Numéros des éléments techniques dont dépend la compatibilité (0 : aucun), selon son
        ''' mode d'imposition ; Nothing si la compatibilité ne dépend d'aucun élément.
        ''' </summary>
        Protected MustOverride Function f_Elements_Compatibilite(ByVal p_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow) As Integer()

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Lignes chargées (toutes celles de la compatibilité, ou la seule chargée par codes).
        ''' </summary>
        Protected ReadOnly Property Lignes() As DataRow()
            Get
                Return _tabLignes
            End Get
        End Property

        ''' <summary>
        ''' Charge toutes les lignes de la compatibilité (opération, machine).
        ''' </summary>
        Public Overloads Function Charger(ByVal p_strCodeActivite As String, ByVal p_strCodeRessource As String) As Boolean
            Decharger()
            _strCodeActivite = If(p_strCodeActivite, String.Empty)
            _strCodeRessource = If(p_strCodeRessource, String.Empty)
            _tabLignes = f_Lignes(Table, f_Filtre_Compatibilite())
            Return _strCodeActivite.Length > 0 AndAlso _strCodeRessource.Length > 0
        End Function

        ''' <summary>
        ''' Charge la ligne des codes d'éléments donnés de la compatibilité chargée en dernier ;
        ''' False si elle n'existe pas.
        ''' </summary>
        Public Overloads Function Charger(ByVal p_strCode1 As String, ByVal p_intNum1 As Integer, ByVal p_strCode2 As String, ByVal p_intNum2 As Integer) As Boolean
            Dim l_oLigne As DataRow = Table.Rows.Find(New Object() {_strCodeActivite, _strCodeRessource, p_intNum1, If(p_strCode1, String.Empty), p_intNum2, If(p_strCode2, String.Empty)})
            If l_oLigne Is Nothing OrElse l_oLigne.RowState = DataRowState.Deleted Then
                Decharger()
                Return False
            End If
            f_Charger_Enregistrement(l_oLigne)
            _tabLignes = New DataRow() {l_oLigne}
            Return True
        End Function

        Public Overrides Sub Decharger()
            MyBase.Decharger()
            _tabLignes = New DataRow() {}
        End Sub

        ''' <summary>
        ''' Nouvelle ligne de la compatibilité (opération, machine), sans élément ni valeur.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            MyBase.f_Initialiser_Nouveau(p_oRow, p_tabParametres)
            _strCodeActivite = f_Texte(p_oRow("COD_ACTIVITE"))
            _strCodeRessource = f_Texte(p_oRow("COD_RESSOURCE"))
            f_Initialiser_Valeurs(p_oRow)
        End Sub

        Private Function f_Filtre_Compatibilite() As String
            Return f_Filtre("COD_ACTIVITE", _strCodeActivite) & " AND " & f_Filtre("COD_RESSOURCE", _strCodeRessource)
        End Function

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' La ligne porte une compatibilité existante (erreur 1) et le code de son premier
        ''' élément (erreur 2) ; une nouvelle ligne ne double pas une ligne existante (erreur 3).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement Is Nothing Then
                p_intErreur = -1
                f_Message("Aucun élément n'est chargé.", MessageBoxIcon.Error)
                Return False
            End If
            If _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(f_Texte(Enregistrement("COD_ACTIVITE")), f_Texte(Enregistrement("COD_RESSOURCE"))) Is Nothing Then
                p_intErreur = 1
                f_Message("La machine n'est pas compatible avec l'opération.", MessageBoxIcon.Error)
                Return False
            End If
            If f_Texte(Enregistrement("COD_ELEMENT_TECHNIQUE_1")).Length = 0 Then
                p_intErreur = 2
                f_Message("L'élément technique doit être renseigné.", MessageBoxIcon.Error)
                Return False
            End If
            If EstNouveau AndAlso Table.Rows.Find(Array.ConvertAll(Table.PrimaryKey, Function(c) Enregistrement(c))) IsNot Nothing Then
                p_intErreur = 3
                f_Message("Une valeur existe déjà pour ces éléments techniques.", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Supprime toutes les lignes chargées.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            For Each l_oLigne As DataRow In _tabLignes
                If l_oLigne.RowState <> DataRowState.Deleted AndAlso l_oLigne.RowState <> DataRowState.Detached Then l_oLigne.Delete()
            Next
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Supprime la ligne chargée par ses codes (une ligne en création est oubliée).
        ''' </summary>
        Public Function SupprimerCourant() As Boolean
            If Enregistrement Is Nothing Then Return False
            If Enregistrement.RowState <> DataRowState.Detached AndAlso Enregistrement.RowState <> DataRowState.Deleted Then Enregistrement.Delete()
            Decharger()
            Return True
        End Function

        ''' <summary>
        ''' Supprime les lignes de la compatibilité qui ne servent plus : sans valeur, pour des
        ''' éléments que le mode d'imposition de la compatibilité n'utilise pas, ou pour des codes
        ''' d'éléments qui n'existent plus.
        ''' </summary>
        Public Sub Purge()
            Dim l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow = _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(_strCodeActivite, _strCodeRessource)
            Dim l_tabElements() As Integer = Nothing
            If l_oLien IsNot Nothing AndAlso l_oLien.RowState <> DataRowState.Deleted Then l_tabElements = f_Elements_Compatibilite(l_oLien)
            For Each l_oLigne As DataRow In f_Lignes(Table, f_Filtre_Compatibilite())
                If l_tabElements Is Nothing OrElse IsDBNull(l_oLigne(Colonne_Valeur)) _
                   OrElse f_Entier(l_oLigne("NUM_ELEMENT_TECHNIQUE_1")) <> l_tabElements(0) OrElse f_Entier(l_oLigne("NUM_ELEMENT_TECHNIQUE_2")) <> l_tabElements(1) _
                   OrElse Not f_Element_Existe(f_Entier(l_oLigne("NUM_ELEMENT_TECHNIQUE_1")), f_Texte(l_oLigne("COD_ELEMENT_TECHNIQUE_1"))) _
                   OrElse (l_tabElements(1) > 0 AndAlso Not f_Element_Existe(l_tabElements(1), f_Texte(l_oLigne("COD_ELEMENT_TECHNIQUE_2")))) Then
                    l_oLigne.Delete()
                End If
            Next
            Decharger()
        End Sub

        Private Function f_Element_Existe(ByVal p_intNum As Integer, ByVal p_strCode As String) As Boolean
            Dim l_oElement As DataRow = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(p_intNum, p_strCode)
            Return l_oElement IsNot Nothing AndAlso l_oElement.RowState <> DataRowState.Deleted
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Coefficients de cadence (COEFF_CADENCE) d'une machine pour une opération, selon un ou deux
    ''' éléments techniques de la tâche (ACTIVITE_RESSOURCE_CADENCE).
    ''' </summary>
    Public Class claAppGestionActiviteRessourceCadence
        Inherits claAppGestionActiviteRessourceElements

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE
            End Get
        End Property

        Protected Overrides ReadOnly Property Colonne_Valeur() As String
            Get
                Return "COEFF_CADENCE"
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow
            Get
                Return CType(MyBase.Enregistrement, dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow)
            End Get
        End Property

        Public Function Enregistrements() As dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow()
            Return Array.ConvertAll(Lignes, Function(r) CType(r, dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow))
        End Function

        ''' <summary>
        ''' Eléments de la cadence : un (mode 3) ou deux (mode 4).
        ''' </summary>
        Protected Overrides Function f_Elements_Compatibilite(ByVal p_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow) As Integer()
            Select Case f_Entier(p_oLien("TYPE_IMPOSITION_CADENCE"))
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1 : Return New Integer() {f_Entier(p_oLien("NUM_ELEMENT_TECHNIQUE_PASSAGE_1")), 0}
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_2 : Return New Integer() {f_Entier(p_oLien("NUM_ELEMENT_TECHNIQUE_PASSAGE_1")), f_Entier(p_oLien("NUM_ELEMENT_TECHNIQUE_PASSAGE_2"))}
            End Select
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Durées de réglage (DUREE_REGLAGE, en minutes) d'une machine pour une opération, selon un
    ''' ou deux éléments techniques de la tâche (ACTIVITE_RESSOURCE_REGLAGE).
    ''' </summary>
    Public Class claAppGestionActiviteRessourceReglage
        Inherits claAppGestionActiviteRessourceElements

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE
            End Get
        End Property

        Protected Overrides ReadOnly Property Colonne_Valeur() As String
            Get
                Return "DUREE_REGLAGE"
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow
            Get
                Return CType(MyBase.Enregistrement, dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow)
            End Get
        End Property

        Public Function Enregistrements() As dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow()
            Return Array.ConvertAll(Lignes, Function(r) CType(r, dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow))
        End Function

        ''' <summary>
        ''' Eléments du réglage : un (mode 2) ou deux (mode 3).
        ''' </summary>
        Protected Overrides Function f_Elements_Compatibilite(ByVal p_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow) As Integer()
            Select Case f_Entier(p_oLien("TYPE_IMPOSITION_DUREE_REGLAGE"))
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_1 : Return New Integer() {f_Entier(p_oLien("NUM_ELEMENT_TECHNIQUE_REGLAGE_1")), 0}
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_2 : Return New Integer() {f_Entier(p_oLien("NUM_ELEMENT_TECHNIQUE_REGLAGE_1")), f_Entier(p_oLien("NUM_ELEMENT_TECHNIQUE_REGLAGE_2"))}
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
