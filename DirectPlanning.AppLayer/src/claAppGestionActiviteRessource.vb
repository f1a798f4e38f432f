Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion de la compatibilité d'une opération avec une machine (table ACTIVITE_RESSOURCE de
    ''' dsActiviteRessource) : famille de machines, cadence imposée (unique, par plages de
    ''' quantités, corrigée selon un ou deux éléments techniques) et durée de réglage imposée
    ''' (unique ou selon un ou deux éléments techniques). Sert aussi de liste : les machines
    ''' d'une opération (ActivitePrincipale) ou les opérations d'une machine
    ''' (RessourcePrincipale).
    ''' </summary>
    Public Class claAppGestionActiviteRessource
        Inherits claAppGestionRoot

#Region "Constantes"

        ' Types d'imposition de la cadence (TYPE_IMPOSITION_CADENCE)
        Public Const cntTypeImpositionCadence_Aucune As Integer = 0
        Public Const cntTypeImpositionCadence_Unique As Integer = 1
        Public Const cntTypeImpositionCadence_Plage As Integer = 2
        Public Const cntTypeImpositionCadence_Element_Technique_1 As Integer = 3
        Public Const cntTypeImpositionCadence_Element_Technique_2 As Integer = 4

        ' Types d'imposition de la durée de réglage (TYPE_IMPOSITION_DUREE_REGLAGE)
        Public Const cntTypeImpositionReglage_Aucune As Integer = 0
        Public Const cntTypeImpositionReglage_Unique As Integer = 1
        Public Const cntTypeImpositionReglage_Elemennt_Technique_1 As Integer = 2
        Public Const cntTypeImpositionReglage_Elemennt_Technique_2 As Integer = 3

#End Region

#Region "Variables"

        Private _strActivitePrincipale As String = String.Empty
        Private _strRessourcePrincipale As String = String.Empty
        Private _oActiviteCadence As claAppGestionActiviteRessourceCadence
        Private _oActiviteReglage As claAppGestionActiviteRessourceReglage

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
            _oActiviteCadence = New claAppGestionActiviteRessourceCadence(p_oBag, p_oPlanning)
            _oActiviteReglage = New claAppGestionActiviteRessourceReglage(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsActiviteRessource.ACTIVITE_RESSOURCERow
            Get
                Return CType(MyBase.Enregistrement, dsActiviteRessource.ACTIVITE_RESSOURCERow)
            End Get
        End Property

        ''' <summary>
        ''' Opération dont Enregistrements donne les machines.
        ''' </summary>
        Public Property ActivitePrincipale() As String
            Get
                Return _strActivitePrincipale
            End Get
            Set(ByVal value As String)
                _strActivitePrincipale = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Machine dont ListeActiviteRessource donne les opérations.
        ''' </summary>
        Public Property RessourcePrincipale() As String
            Get
                Return _strRessourcePrincipale
            End Get
            Set(ByVal value As String)
                _strRessourcePrincipale = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Machines compatibles de l'opération principale, dans l'ordre des machines ; Nothing
        ''' sans opération principale.
        ''' </summary>
        Public Function Enregistrements() As dsActiviteRessource.ACTIVITE_RESSOURCERow()
            If _strActivitePrincipale.Length = 0 Then Return Nothing
            Dim l_tab() As DataRow = f_Lignes(Table, f_Filtre("COD_ACTIVITE", _strActivitePrincipale), "COD_RESSOURCE")
            Array.Sort(l_tab, Function(a, b) f_Ordre_Ressource(a).CompareTo(f_Ordre_Ressource(b)))
            Return Array.ConvertAll(l_tab, Function(r) CType(r, dsActiviteRessource.ACTIVITE_RESSOURCERow))
        End Function

        ''' <summary>
        ''' Codes des opérations compatibles avec la machine principale.
        ''' </summary>
        Public Function ListeActiviteRessource() As List(Of String)
            Dim l_col As New List(Of String)
            For Each l_oLigne As DataRow In f_Lignes(Table, f_Filtre("COD_RESSOURCE", _strRessourcePrincipale), "COD_ACTIVITE")
                l_col.Add(CStr(l_oLigne("COD_ACTIVITE")))
            Next
            Return l_col
        End Function

        ''' <summary>
        ''' Coefficients de cadence de la compatibilité chargée (Charger_RessourceCadence).
        ''' </summary>
        Public ReadOnly Property ActiviteCadence() As claAppGestionActiviteRessourceCadence
            Get
                Return _oActiviteCadence
            End Get
        End Property

        ''' <summary>
        ''' Durées de réglage de la compatibilité chargée (Charger_RessourceReglage).
        ''' </summary>
        Public ReadOnly Property ActiviteReglage() As claAppGestionActiviteRessourceReglage
            Get
                Return _oActiviteReglage
            End Get
        End Property

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            Return MyBase.Charger(p_tabCle)
        End Function

        Public Sub Charger_RessourceCadence()
            If Enregistrement IsNot Nothing Then _oActiviteCadence.Charger(Enregistrement.COD_ACTIVITE, Enregistrement.COD_RESSOURCE)
        End Sub

        Public Sub Charger_RessourceReglage()
            If Enregistrement IsNot Nothing Then _oActiviteReglage.Charger(Enregistrement.COD_ACTIVITE, Enregistrement.COD_RESSOURCE)
        End Sub

        ''' <summary>
        ''' Nouvelle compatibilité (opération, machine, famille) : ni cadence ni réglage imposés.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            MyBase.f_Initialiser_Nouveau(p_oRow, p_tabParametres)
            If p_tabParametres.Length > 2 Then p_oRow("ID_ACTIVITE_FAMILLE_RESSOURCE") = p_tabParametres(2)
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(f_Texte(p_oRow("COD_RESSOURCE")))
            If l_oRessource IsNot Nothing Then p_oRow("LIB_RESSOURCE") = l_oRessource("LIB_RESSOURCE")
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Imposition de la cadence et du réglage"

        ''' <summary>
        ''' Change le mode de cadence : la cadence et les coefficients par éléments techniques
        ''' déjà saisis sont effacés.
        ''' </summary>
        Public Sub Change_Imposition_Cadence(ByVal p_intType As Integer)
            If Enregistrement Is Nothing Then Exit Sub
            Charger_RessourceCadence()
            _oActiviteCadence.Supprimer()
            With Enregistrement
                .TYPE_IMPOSITION_CADENCE = p_intType
                .CADENCE = 0
                .NUM_ELEMENT_TECHNIQUE_PASSAGE_1 = 0
                .NUM_ELEMENT_TECHNIQUE_PASSAGE_2 = 0
            End With
        End Sub

        ''' <summary>
        ''' Change le mode de réglage : les durées par éléments techniques déjà saisies sont
        ''' effacées.
        ''' </summary>
        Public Sub Change_Imposition_Reglage(ByVal p_intType As Integer)
            If Enregistrement Is Nothing Then Exit Sub
            Charger_RessourceReglage()
            _oActiviteReglage.Supprimer()
            With Enregistrement
                .TYPE_IMPOSITION_DUREE_REGLAGE = p_intType
                .NUM_ELEMENT_TECHNIQUE_REGLAGE_1 = 0
                .NUM_ELEMENT_TECHNIQUE_REGLAGE_2 = 0
            End With
        End Sub

        ''' <summary>
        ''' Vrai si la cadence ou le réglage de la compatibilité dépendent de l'élément technique
        ''' n° p_intNumElement.
        ''' </summary>
        Friend Shared Function Utilise_Element_Technique(ByVal p_oLigne As dsActiviteRessource.ACTIVITE_RESSOURCERow, ByVal p_intNumElement As Integer) As Boolean
            Dim l_intCadence As Integer = f_Entier(p_oLigne("TYPE_IMPOSITION_CADENCE"))
            Dim l_intReglage As Integer = f_Entier(p_oLigne("TYPE_IMPOSITION_DUREE_REGLAGE"))
            If l_intCadence >= cntTypeImpositionCadence_Element_Technique_1 AndAlso f_Entier(p_oLigne("NUM_ELEMENT_TECHNIQUE_PASSAGE_1")) = p_intNumElement Then Return True
            If l_intCadence = cntTypeImpositionCadence_Element_Technique_2 AndAlso f_Entier(p_oLigne("NUM_ELEMENT_TECHNIQUE_PASSAGE_2")) = p_intNumElement Then Return True
            If l_intReglage >= cntTypeImpositionReglage_Elemennt_Technique_1 AndAlso f_Entier(p_oLigne("NUM_ELEMENT_TECHNIQUE_REGLAGE_1")) = p_intNumElement Then Return True
            Return l_intReglage = cntTypeImpositionReglage_Elemennt_Technique_2 AndAlso f_Entier(p_oLigne("NUM_ELEMENT_TECHNIQUE_REGLAGE_2")) = p_intNumElement
        End Function

        Private Function f_Ordre_Ressource(ByVal p_oLigne As DataRow) As Integer
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(CStr(p_oLigne("COD_RESSOURCE")))
            If l_oRessource Is Nothing OrElse l_oRessource.IsORDRENull Then Return Integer.MaxValue
            Return l_oRessource.ORDRE
        End Function

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' L'opération et la machine existent (erreur 1), la famille appartient à l'opération
        ''' (erreur 2), puis clé unique.
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                If _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(f_Texte(Enregistrement("COD_ACTIVITE"))) Is Nothing _
                   OrElse _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(f_Texte(Enregistrement("COD_RESSOURCE"))) Is Nothing Then
                    p_intErreur = 1
                    f_Message("L'opération ou la machine n'existe pas.", MessageBoxIcon.Error)
                    Return False
                End If
                Dim l_oFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow = _oPlanning.dsActiviteFamilleRessource.ACTIVITE_FAMILLE_RESSOURCE.FindByID_ACTIVITE_FAMILLE_RESSOURCE(Enregistrement.ID_ACTIVITE_FAMILLE_RESSOURCE)
                If l_oFamille Is Nothing OrElse f_Texte(l_oFamille("COD_ACTIVITE")) <> Enregistrement.COD_ACTIVITE Then
                    p_intErreur = 2
                    f_Message("La famille de machines n'appartient pas à l'opération '" & Enregistrement.COD_ACTIVITE & "'.", MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Enregistre la compatibilité et la reporte dans les compatibilités de dsActivite.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            Dim l_oLien As dsActiviteRessource.ACTIVITE_RESSOURCERow = Enregistrement
            If Not MyBase.Enregistrer() OrElse l_oLien Is Nothing Then Return False
            f_Reporter_Ligne(l_oLien, _oPlanning.dsActivite.ACTIVITE_RESSOURCE)
            Return True
        End Function

        ''' <summary>
        ''' Retire la machine des machines compatibles de l'opération (avec ses cadences et ses
        ''' réglages), sauf si des tâches de cette opération sont sur la machine.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strActivite As String = Enregistrement.COD_ACTIVITE
            Dim l_strRessource As String = Enregistrement.COD_RESSOURCE
            Dim l_strFiltre As String = f_Filtre("COD_ACTIVITE", l_strActivite) & " AND " & f_Filtre("COD_RESSOURCE", l_strRessource)
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsTache.TACHE, l_strFiltre), "des tâches de l'opération '" & l_strActivite & "' sont sur la machine '" & l_strRessource & "'") Then Return False

            f_Supprimer_Lignes(_oPlanning.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE, l_strFiltre)
            f_Supprimer_Lignes(_oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE, l_strFiltre)
            f_Retirer_Ligne(_oPlanning.dsActivite.ACTIVITE_RESSOURCE, l_strActivite, l_strRessource)
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

    End Class

End Namespace
