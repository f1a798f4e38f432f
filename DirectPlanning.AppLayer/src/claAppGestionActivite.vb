Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une opération (activité, table ACTIVITE de dsActivite) : code unique, libellé
    ''' obligatoire, unité d'oeuvre (figée dès que des machines sont compatibles), familles de
    ''' machines compatibles (ActiviteFamille) et machines compatibles (ActiviteRessource). Une
    ''' opération qu'une tâche utilise, ou qui est l'opération par défaut d'une machine, ne peut
    ''' pas être supprimée.
    ''' </summary>
    Public Class claAppGestionActivite
        Inherits claAppGestionRoot

#Region "Variables"

        Private _oActiviteRessource As claAppGestionActiviteRessource
        Private _oActiviteFamille As claAppGestionActiviteRessourceFamille

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
            _oActiviteRessource = New claAppGestionActiviteRessource(p_oBag, p_oPlanning)
            _oActiviteFamille = New claAppGestionActiviteRessourceFamille(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Propriétés"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsActivite.ACTIVITE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsActivite.ACTIVITERow
            Get
                Return CType(MyBase.Enregistrement, dsActivite.ACTIVITERow)
            End Get
        End Property

        ''' <summary>
        ''' Libellé de l'opération chargée.
        ''' </summary>
        Public ReadOnly Property Nom() As String
            Get
                If Enregistrement Is Nothing Then Return String.Empty
                Return f_Texte(Enregistrement("LIB_ACTIVITE"))
            End Get
        End Property

        ''' <summary>
        ''' Machines compatibles de l'opération chargée.
        ''' </summary>
        Public ReadOnly Property ActiviteRessource() As claAppGestionActiviteRessource
            Get
                Return _oActiviteRessource
            End Get
        End Property

        ''' <summary>
        ''' Familles de machines de l'opération (Charger_RessourceFamille).
        ''' </summary>
        Public ReadOnly Property ActiviteFamille() As claAppGestionActiviteRessourceFamille
            Get
                Return _oActiviteFamille
            End Get
        End Property

        ''' <summary>
        ''' Vrai si l'opération chargée est l'opération par défaut d'une machine.
        ''' </summary>
        Public Function Est_Operation_Defaut() As Boolean
            If Enregistrement Is Nothing Then Return False
            Return f_Nombre_Lignes(_oPlanning.dsRessource.RESSOURCE, f_Filtre("COD_ACTIVITE_DEFAUT", Enregistrement.COD_ACTIVITE)) > 0
        End Function

#End Region

#Region "Chargement"

        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            f_Normaliser(f_Trouver(p_tabCle))
            If Not MyBase.Charger(p_tabCle) Then Return False
            _oActiviteRessource.ActivitePrincipale = Enregistrement.COD_ACTIVITE
            Return True
        End Function

        Public Overrides Sub Decharger()
            MyBase.Decharger()
            If _oActiviteRessource IsNot Nothing Then _oActiviteRessource.ActivitePrincipale = String.Empty
        End Sub

        ''' <summary>
        ''' Charge les familles de machines de l'opération (sa famille n° 1 est créée si elle
        ''' manque) et, avec p_blnRessources, ses machines compatibles.
        ''' </summary>
        Public Sub Charger_RessourceFamille(Optional ByVal p_blnRessources As Boolean = False)
            If Enregistrement Is Nothing Then Exit Sub
            _oActiviteFamille.Lecture_Seule = Lecture_Seule
            _oActiviteFamille.Charger_Activite(Enregistrement.COD_ACTIVITE)
            If p_blnRessources Then _oActiviteRessource.ActivitePrincipale = Enregistrement.COD_ACTIVITE
        End Sub

        ''' <summary>
        ''' Nouvelle opération : code donné, couleur libre suivante (si le registre le demande), dernière de la liste.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            If p_oRow.IsNull("COULEUR") OrElse p_oRow.IsNull("COD_ACTIVITE") Then p_oRow("COULEUR") = f_Couleur_Nouvelle(SysRegistre.eCleSysRegistre_AttibutionCouleur.AttributionCouleur_Operation)
            p_oRow("COD_ACTIVITE") = If(p_tabParametres.Length > 0, f_Texte(p_tabParametres(0)), String.Empty)
            p_oRow("ORDRE") = f_Ordre_Suivant(Table)
            f_Initialiser_Valeurs(p_oRow)
        End Sub

#End Region

#Region "Contrôles, enregistrement et suppression"

        ''' <summary>
        ''' Code saisi et unique (erreur 1), libellé saisi (2), unité d'oeuvre connue et inchangée
        ''' tant que des machines sont compatibles (3).
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            p_intErreur = 0
            If Enregistrement IsNot Nothing Then
                If Not f_Controler_Code_Libelle("COD_ACTIVITE", "LIB_ACTIVITE", 1, 2, p_intErreur) Then Return False
                Dim l_strUnite As String = f_Texte(Enregistrement("COD_UNITE_OEUVRE"))
                If l_strUnite.Length > 0 AndAlso _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(l_strUnite) Is Nothing Then
                    p_intErreur = 3
                    f_Message("L'unité d'oeuvre '" & l_strUnite & "' n'existe pas.", MessageBoxIcon.Error)
                    Return False
                End If
                If Not EstNouveau AndAlso Enregistrement.RowState = DataRowState.Modified _
                   AndAlso f_Texte(Enregistrement("COD_UNITE_OEUVRE", DataRowVersion.Original)) <> l_strUnite _
                   AndAlso f_Nombre_Lignes(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE, f_Filtre("COD_ACTIVITE", Enregistrement.COD_ACTIVITE)) > 0 Then
                    p_intErreur = 3
                    f_Message("L'unité d'oeuvre ne peut pas changer : des machines sont compatibles avec l'opération.", MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        ''' <summary>
        ''' Enregistre l'opération (une nouvelle reçoit sa famille n° 1) et la reporte dans les
        ''' opérations de dsRessource.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            Dim l_oActivite As dsActivite.ACTIVITERow = Enregistrement
            Dim l_blnNouvelle As Boolean = EstNouveau
            If Not MyBase.Enregistrer() OrElse l_oActivite Is Nothing Then Return False
            f_Reporter_Ligne(l_oActivite, _oPlanning.dsRessource.ACTIVITE)
            If l_blnNouvelle Then Charger_RessourceFamille()
            _oActiviteRessource.ActivitePrincipale = l_oActivite.COD_ACTIVITE
            Return True
        End Function

        ''' <summary>
        ''' Supprime l'opération après confirmation, sauf si une tâche l'utilise ou si elle est
        ''' l'opération par défaut d'une machine ; ses familles et ses machines compatibles (avec
        ''' cadences et réglages) partent avec elle.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Enregistrement Is Nothing OrElse Lecture_Seule Then Return False
            Dim l_strCode As String = Enregistrement.COD_ACTIVITE
            Dim l_strFiltre As String = f_Filtre("COD_ACTIVITE", l_strCode)
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsTache.TACHE, l_strFiltre), "des tâches utilisent l'opération '" & l_strCode & "'") Then Return False
            If Not f_Controler_Usage(f_Nombre_Lignes(_oPlanning.dsRessource.RESSOURCE, f_Filtre("COD_ACTIVITE_DEFAUT", l_strCode)), "l'opération '" & l_strCode & "' est l'opération par défaut de machines") Then Return False
            If Not f_Confirmer("Voulez-vous supprimer l'opération '" & l_strCode & " - " & Nom & "' ?") Then Return False

            With _oPlanning
                f_Supprimer_Lignes(.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE, l_strFiltre)
                f_Supprimer_Lignes(.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE, l_strFiltre)
                f_Supprimer_Lignes(.dsActiviteRessource.ACTIVITE_RESSOURCE, l_strFiltre)
                f_Supprimer_Lignes(.dsActivite.ACTIVITE_RESSOURCE, l_strFiltre)
                f_Supprimer_Lignes(.dsActiviteFamilleRessource.ACTIVITE_FAMILLE_RESSOURCE, l_strFiltre)
                f_Retirer_Ligne(.dsRessource.ACTIVITE, l_strCode)
            End With
            Enregistrement.Delete()
            Decharger()
            Return True
        End Function

#End Region

    End Class

End Namespace
