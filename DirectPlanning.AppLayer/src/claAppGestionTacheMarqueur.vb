Imports CalreVo.Kernel

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Etat d'un marqueur d'une tâche, tel que le détail de la tâche l'affiche.
    ''' </summary>
    Public Class claEtatMarqueur
        Public Actif As Boolean
        Public Num_Etat As Short = 1
        ''' <summary>Réception de l'élément : reçu le..., prévu le..., attendu.</summary>
        Public InfosReception As String = String.Empty
        ''' <summary>Alerte du marqueur (élément non reçu à temps).</summary>
        Public EnAlerte As Boolean
        ''' <summary>Réception prévue dépassée sans réception.</summary>
        Public EnRetard As Boolean
        ''' <summary>Note du marqueur (texte riche).</summary>
        Public Note As String = String.Empty
    End Class

    ''' <summary>
    ''' Gestion d'un marqueur d'une tâche (table TACHE_MARQUEUR) : état, réception de l'élément,
    ''' données paramétrables ; sa configuration (CONFIG_MARQUEUR) dit son type : 1 simple
    ''' (actif / inactif), 2 à états, 3 à états avec réception.
    ''' </summary>
    Public Class claAppGestionTacheMarqueur
        Inherits claAppGestionRoot

#Region "Constantes"

        Public Const TYPE_SIMPLE As Integer = 1
        Public Const TYPE_RECEPTION As Integer = 3

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Table et enregistrement"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsTacheMarqueur.TACHE_MARQUEURRow
            Get
                Return CType(MyBase.Enregistrement, dsTacheMarqueur.TACHE_MARQUEURRow)
            End Get
        End Property

        ''' <summary>
        ''' Configuration du marqueur, chargée.
        ''' </summary>
        Public ReadOnly Property ConfigMarqueur() As claAppgestionConfigMarqueur
            Get
                Dim l_oConfig As New claAppgestionConfigMarqueur(_oBag, _oPlanning)
                l_oConfig.Active_Evenement_Message = False
                If EstCharger Then l_oConfig.Charger(Enregistrement.NUM_MARQUEUR)
                Return l_oConfig
            End Get
        End Property

        Private ReadOnly Property f_Config() As dsConfigMarqueur.CONFIG_MARQUEURRow
            Get
                If Not EstCharger Then Return Nothing
                Return _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(Enregistrement.NUM_MARQUEUR)
            End Get
        End Property

#End Region

#Region "Création, chargement"

        ''' <summary>
        ''' Nouveau marqueur p_tabParametres(1) de la tâche p_tabParametres(0) : inactif, état 1,
        ''' élément non reçu, sans note.
        ''' </summary>
        Protected Overrides Sub f_Initialiser_Nouveau(ByVal p_oRow As DataRow, ByVal p_tabParametres() As Object)
            MyBase.f_Initialiser_Nouveau(p_oRow, p_tabParametres)
            Dim l_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow = CType(p_oRow, dsTacheMarqueur.TACHE_MARQUEURRow)
            l_oMarqueur.FLAG_ACTIF = False
            l_oMarqueur.NUM_ETAT = 1
            l_oMarqueur.RECEPTION_ELEMENT = False
            l_oMarqueur.NUM_ALERTE_MARQUEUR = 0
            l_oMarqueur.MEMO_MARQUEUR = String.Empty
        End Sub

        ''' <summary>
        ''' Prend la ligne du marqueur déjà lue (collection des marqueurs de la tâche).
        ''' </summary>
        Friend Sub Charger_Enregistrement(ByVal p_oLigne As dsTacheMarqueur.TACHE_MARQUEURRow)
            f_Normaliser(p_oLigne)
            f_Charger_Enregistrement(p_oLigne)
        End Sub

#End Region

#Region "Etat"

        ''' <summary>
        ''' Un marqueur simple passe d'actif à inactif et inversement.
        ''' </summary>
        Public Sub Basculer_Activation_Marqueur_Simple()
            If Not EstCharger Then Exit Sub
            Enregistrement.FLAG_ACTIF = Not (Not Enregistrement.IsFLAG_ACTIFNull AndAlso Enregistrement.FLAG_ACTIF)
            Enregistrement.NUM_ETAT = 1
        End Sub

        ''' <summary>
        ''' Etat affiché du marqueur : actif, état, réception (reçu / prévu / attendu), retard et
        ''' alerte, note.
        ''' </summary>
        Public Function GetEtatMarqueur() As claEtatMarqueur
            Dim l_oEtat As New claEtatMarqueur
            If Not EstCharger Then Return l_oEtat
            With Enregistrement
                l_oEtat.Actif = Not .IsFLAG_ACTIFNull AndAlso .FLAG_ACTIF
                l_oEtat.Num_Etat = CShort(If(.IsNUM_ETATNull OrElse .NUM_ETAT < 1, 1, .NUM_ETAT))
                l_oEtat.Note = If(.IsMEMO_MARQUEURNull, String.Empty, .MEMO_MARQUEUR)
                l_oEtat.EnRetard = Est_En_Retard()
                l_oEtat.EnAlerte = l_oEtat.Actif AndAlso Not .IsNUM_ALERTE_MARQUEURNull AndAlso .NUM_ALERTE_MARQUEUR > 0
                If Est_Reception() Then
                    If Not .IsRECEPTION_ELEMENTNull AndAlso .RECEPTION_ELEMENT AndAlso Not .IsDATE_RECEPTION_EFFECTIVENull Then
                        l_oEtat.InfosReception = "Reçu le " & .DATE_RECEPTION_EFFECTIVE.ToString("g")
                    ElseIf Not .IsDATE_RECEPTION_PREVUENull Then
                        l_oEtat.InfosReception = "Prévu le " & .DATE_RECEPTION_PREVUE.ToString("g")
                    Else
                        l_oEtat.InfosReception = "Attente de réception"
                    End If
                End If
            End With
            Return l_oEtat
        End Function

        ''' <summary>
        ''' Marqueur à réception (type 3) actif.
        ''' </summary>
        Friend Function Est_Reception() As Boolean
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = f_Config
            Return l_oConfig IsNot Nothing AndAlso Not l_oConfig.IsTYPE_MARQUEURNull AndAlso l_oConfig.TYPE_MARQUEUR = TYPE_RECEPTION _
                   AndAlso Not Enregistrement.IsFLAG_ACTIFNull AndAlso Enregistrement.FLAG_ACTIF
        End Function

        Friend Function Est_Recu() As Boolean
            Return Not Enregistrement.IsRECEPTION_ELEMENTNull AndAlso Enregistrement.RECEPTION_ELEMENT
        End Function

        ''' <summary>
        ''' Elément attendu dont la réception prévue est dépassée.
        ''' </summary>
        Friend Function Est_En_Retard() As Boolean
            Return Est_Reception() AndAlso Not Est_Recu() AndAlso Not Enregistrement.IsDATE_RECEPTION_PREVUENull _
                   AndAlso Enregistrement.DATE_RECEPTION_PREVUE < Now
        End Function

        ''' <summary>
        ''' Date à partir de laquelle l'élément est disponible pour la tâche (réception effective
        ''' ou prévue, plus le délai de mise à disposition du registre) ; #12/31/1899# sans
        ''' réception à attendre.
        ''' </summary>
        Friend Function Date_Disponibilite() As Date
            If Not Est_Reception() Then Return claAppGestionTache.CONTRAINTE_ABSENTE
            Dim l_intDelai As Integer = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.GestionMarqueur_NbMinuteDureeReceptionElement))
            If Est_Recu() AndAlso Not Enregistrement.IsDATE_RECEPTION_EFFECTIVENull Then Return Enregistrement.DATE_RECEPTION_EFFECTIVE.AddMinutes(l_intDelai)
            If Not Enregistrement.IsDATE_RECEPTION_PREVUENull Then Return Enregistrement.DATE_RECEPTION_PREVUE.AddMinutes(l_intDelai)
            Return claAppGestionTache.CONTRAINTE_ABSENTE
        End Function

        ''' <summary>
        ''' Alerte du marqueur : élément attendu en retard, ou arrivant après le début de la tâche
        ''' quand la configuration le demande.
        ''' </summary>
        Friend Sub Actualiser_Alerte(ByVal p_dteDebutTache As Date)
            If Not EstCharger Then Exit Sub
            Dim l_intAlerte As Integer = 0
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = f_Config
            If Est_Reception() AndAlso Not Est_Recu() Then
                If Est_En_Retard() Then
                    l_intAlerte = 1
                ElseIf l_oConfig IsNot Nothing AndAlso Not l_oConfig.IsFLAG_ALERTE_ELEMENT_NON_RECUNull AndAlso l_oConfig.FLAG_ALERTE_ELEMENT_NON_RECU _
                       AndAlso Date_Disponibilite() <> claAppGestionTache.CONTRAINTE_ABSENTE AndAlso Date_Disponibilite() > p_dteDebutTache Then
                    l_intAlerte = 1
                End If
            End If
            If Enregistrement.IsNUM_ALERTE_MARQUEURNull OrElse Enregistrement.NUM_ALERTE_MARQUEUR <> l_intAlerte Then Enregistrement.NUM_ALERTE_MARQUEUR = l_intAlerte
        End Sub

#End Region

#Region "Validation"

        ''' <summary>
        ''' Un marqueur configuré et actif dans la configuration ; un élément déclaré reçu a sa
        ''' date de réception effective (erreur 1).
        ''' </summary>
        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = f_Config
            If l_oConfig Is Nothing Then
                p_intErreur = 2
                f_Message("Le marqueur n° " & Enregistrement.NUM_MARQUEUR.ToString & " n'est pas configuré.", MessageBoxIcon.Error)
                Return False
            End If
            If Est_Reception() AndAlso Est_Recu() AndAlso Enregistrement.IsDATE_RECEPTION_EFFECTIVENull Then
                p_intErreur = 1
                f_Message("La date de réception effective de l'élément doit être renseignée.", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Marqueurs (1 à 10) d'une tâche chargée : un objet de gestion par marqueur configuré,
    ''' créé au premier accès ; enregistrés avec la tâche. Un marqueur à portée étendue est
    ''' recopié à l'enregistrement sur les autres tâches de même valeur de l'entité de portée
    ''' (tab_Taches_Portee).
    ''' </summary>
    Public Class claColGestionMarqueurs

#Region "Variables"

        Private _oBag As claBag
        Private _oPlanning As ClaAppPlanning
        Private _oTache As claAppGestionTache
        Private _dicMarqueurs As New SortedDictionary(Of Integer, claAppGestionTacheMarqueur)
        Private _colTachesPortee As List(Of dsTache.TACHERow)
        Private _strDernier_Message As String = String.Empty

#End Region

#Region "Constructeur"

        Friend Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning, ByVal p_oTache As claAppGestionTache)
            _oBag = p_oBag
            _oPlanning = p_oPlanning
            _oTache = p_oTache
        End Sub

#End Region

#Region "Accès aux marqueurs"

        Public ReadOnly Property Dernier_Message() As String
            Get
                Return _strDernier_Message
            End Get
        End Property

        ''' <summary>
        ''' Objet de gestion du marqueur p_intNumMarqueur de la tâche (un nouveau marqueur s'il
        ''' n'est pas encore posé) ; Nothing si le marqueur n'est pas configuré et actif.
        ''' </summary>
        Public Function GetObjetGestionMarqueur(ByVal p_intNumMarqueur As Integer) As claAppGestionTacheMarqueur
            Dim l_oGestion As claAppGestionTacheMarqueur = Nothing
            If _dicMarqueurs.TryGetValue(p_intNumMarqueur, l_oGestion) Then Return l_oGestion
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(p_intNumMarqueur)
            If l_oConfig Is Nothing OrElse l_oConfig.IsFLAG_ACTIFNull OrElse Not l_oConfig.FLAG_ACTIF Then
                _strDernier_Message = "Le marqueur n° " & p_intNumMarqueur.ToString & " n'est pas configuré ou n'est pas actif."
                Return Nothing
            End If
            l_oGestion = New claAppGestionTacheMarqueur(_oBag, _oPlanning)
            Dim l_oLigne As dsTacheMarqueur.TACHE_MARQUEURRow = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHENUM_MARQUEUR(_oTache.Identifiant, p_intNumMarqueur)
            If l_oLigne IsNot Nothing AndAlso l_oLigne.RowState <> DataRowState.Deleted Then
                l_oGestion.Charger_Enregistrement(l_oLigne)
            Else
                l_oGestion.Ajouter(_oTache.Identifiant, p_intNumMarqueur)
            End If
            _dicMarqueurs.Add(p_intNumMarqueur, l_oGestion)
            Return l_oGestion
        End Function

        ''' <summary>
        ''' Etat du marqueur (inactif s'il n'est ni configuré ni posé).
        ''' </summary>
        Public Function GetEtatMarqueur(ByVal p_intNumMarqueur As Integer) As claEtatMarqueur
            Dim l_oGestion As claAppGestionTacheMarqueur = GetObjetGestionMarqueur(p_intNumMarqueur)
            If l_oGestion Is Nothing Then Return New claEtatMarqueur
            Return l_oGestion.GetEtatMarqueur()
        End Function

        Public Function EstMarqueurSimple(ByVal p_intNumMarqueur As Integer) As Boolean
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(p_intNumMarqueur)
            Return l_oConfig IsNot Nothing AndAlso Not l_oConfig.IsTYPE_MARQUEURNull AndAlso l_oConfig.TYPE_MARQUEUR = claAppGestionTacheMarqueur.TYPE_SIMPLE
        End Function

        ''' <summary>
        ''' Pinceau du marqueur dans le schéma de la tâche : couleur simple, couleur de l'état,
        ''' couleur d'alerte, ou couleur d'inactivité ; p_blnInactifVisible reçoit vrai si le
        ''' marqueur se dessine même inactif. Nothing pour un marqueur non configuré.
        ''' </summary>
        Public Function GetBrushMarqueur(ByVal p_intNumMarqueur As Integer, ByRef p_blnInactifVisible As Boolean) As Brush
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(p_intNumMarqueur)
            If l_oConfig Is Nothing OrElse l_oConfig.IsFLAG_ACTIFNull OrElse Not l_oConfig.FLAG_ACTIF Then
                p_blnInactifVisible = False
                Return Nothing
            End If
            p_blnInactifVisible = Not l_oConfig.IsFLAG_INACTIF_VISIBLENull AndAlso l_oConfig.FLAG_INACTIF_VISIBLE
            Dim l_oEtat As claEtatMarqueur = GetEtatMarqueur(p_intNumMarqueur)
            If Not l_oEtat.Actif Then Return New claCouleur(f_Entier(l_oConfig, "COULEUR_INACTIF")).GetBrush(eMotifCouleur.Aucun)
            If l_oEtat.EnAlerte Then Return New claCouleur(f_Entier(l_oConfig, "COULEUR_ALERTE")).GetBrush(eMotifCouleur.Aucun)
            If EstMarqueurSimple(p_intNumMarqueur) Then Return New claCouleur(f_Entier(l_oConfig, "COULEUR_SIMPLE")).GetBrush(f_Entier(l_oConfig, "MOTIF_SIMPLE"))
            Return New claCouleur(f_Entier_Etat(l_oConfig, "COULEUR_ETAT", l_oEtat.Num_Etat)).GetBrush(f_Entier_Etat(l_oConfig, "MOTIF_ETAT", l_oEtat.Num_Etat))
        End Function

        ''' <summary>
        ''' Colonne p_strColonne & "_" & état de la configuration, sinon la colonne sans numéro.
        ''' </summary>
        Private Shared Function f_Entier_Etat(ByVal p_oConfig As DataRow, ByVal p_strColonne As String, ByVal p_intEtat As Integer) As Integer
            Dim l_strColonne As String = p_strColonne & "_" & p_intEtat.ToString
            If p_oConfig.Table.Columns.Contains(l_strColonne) Then Return f_Entier(p_oConfig, l_strColonne)
            Return f_Entier(p_oConfig, p_strColonne)
        End Function

        Private Shared Function f_Entier(ByVal p_oConfig As DataRow, ByVal p_strColonne As String) As Integer
            If IsDBNull(p_oConfig(p_strColonne)) Then Return 0
            Return CInt(p_oConfig(p_strColonne))
        End Function

#End Region

#Region "Actions"

        ''' <summary>
        ''' Un marqueur simple change d'état d'activation.
        ''' </summary>
        Public Sub Basculer_Activation_Marqueur(ByVal p_intNumMarqueur As Integer)
            Dim l_oGestion As claAppGestionTacheMarqueur = GetObjetGestionMarqueur(p_intNumMarqueur)
            If l_oGestion IsNot Nothing Then l_oGestion.Basculer_Activation_Marqueur_Simple()
        End Sub

        Public Sub Desactiver_Marqueur(ByVal p_intNumMarqueur As Integer)
            Dim l_oGestion As claAppGestionTacheMarqueur = GetObjetGestionMarqueur(p_intNumMarqueur)
            If l_oGestion Is Nothing Then Exit Sub
            l_oGestion.Enregistrement.FLAG_ACTIF = False
            l_oGestion.Enregistrement.NUM_ETAT = 1
        End Sub

        ''' <summary>
        ''' Début au plus tôt imposé par les éléments à recevoir (p_intNumMarqueur : un seul
        ''' marqueur, -1 : tous) ; #12/31/1899# sans élément attendu.
        ''' </summary>
        Friend Function Date_Plus_Tot(ByVal p_intNumMarqueur As Integer) As Date
            Dim l_dteResultat As Date = claAppGestionTache.CONTRAINTE_ABSENTE
            For l_intNum As Integer = 1 To 10
                If p_intNumMarqueur > 0 AndAlso l_intNum <> p_intNumMarqueur Then Continue For
                If Not f_Marqueur_Pose(l_intNum) Then Continue For
                Dim l_dte As Date = GetObjetGestionMarqueur(l_intNum).Date_Disponibilite()
                If l_dte <> claAppGestionTache.CONTRAINTE_ABSENTE AndAlso (l_dteResultat = claAppGestionTache.CONTRAINTE_ABSENTE OrElse l_dte > l_dteResultat) Then l_dteResultat = l_dte
            Next
            Return l_dteResultat
        End Function

        ''' <summary>
        ''' Alertes des marqueurs posés recalculées d'après le début de la tâche.
        ''' </summary>
        Friend Sub Actualiser_Alertes()
            For l_intNum As Integer = 1 To 10
                If f_Marqueur_Pose(l_intNum) Then GetObjetGestionMarqueur(l_intNum).Actualiser_Alerte(_oTache.Date_Debut_Tache)
            Next
        End Sub

        ''' <summary>
        ''' Vrai si le marqueur est déjà pris en charge ou posé sur la tâche.
        ''' </summary>
        Private Function f_Marqueur_Pose(ByVal p_intNumMarqueur As Integer) As Boolean
            If _dicMarqueurs.ContainsKey(p_intNumMarqueur) Then Return True
            Dim l_oLigne As dsTacheMarqueur.TACHE_MARQUEURRow = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHENUM_MARQUEUR(_oTache.Identifiant, p_intNumMarqueur)
            Return l_oLigne IsNot Nothing AndAlso l_oLigne.RowState <> DataRowState.Deleted AndAlso GetObjetGestionMarqueur(p_intNumMarqueur) IsNot Nothing
        End Function

        ''' <summary>
        ''' Les marqueurs d'une autre tâche deviennent ceux de la tâche (duplication).
        ''' </summary>
        Friend Sub Copier(ByVal p_tabMarqueurs() As dsTacheMarqueur.TACHE_MARQUEURRow)
            For Each l_oSource As dsTacheMarqueur.TACHE_MARQUEURRow In p_tabMarqueurs
                Dim l_oGestion As claAppGestionTacheMarqueur = GetObjetGestionMarqueur(l_oSource.NUM_MARQUEUR)
                If l_oGestion Is Nothing Then Continue For
                l_oGestion.Enregistrement.ItemArray = l_oSource.ItemArray
                l_oGestion.Enregistrement.ID_TACHE = _oTache.Identifiant
            Next
        End Sub

#End Region

#Region "Enregistrement"

        Public ReadOnly Property EstModifie() As Boolean
            Get
                For Each l_oGestion As claAppGestionTacheMarqueur In _dicMarqueurs.Values
                    If l_oGestion.EstCharger AndAlso Not l_oGestion.EstNouveau AndAlso l_oGestion.EstModifie Then Return True
                    If l_oGestion.EstNouveau AndAlso Not l_oGestion.Enregistrement.IsFLAG_ACTIFNull AndAlso l_oGestion.Enregistrement.FLAG_ACTIF Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Tâches qui ont reçu, au dernier enregistrement, un marqueur à portée étendue (Nothing
        ''' sans marqueur à portée étendue modifié).
        ''' </summary>
        Public ReadOnly Property tab_Taches_Portee() As List(Of dsTache.TACHERow)
            Get
                Return _colTachesPortee
            End Get
        End Property

        ''' <summary>
        ''' Reporte les marqueurs modifiés : un nouveau marqueur est ajouté s'il a été activé ou
        ''' renseigné ; un marqueur à portée étendue est recopié sur les tâches de même valeur de
        ''' l'entité de portée. Les lignes créées sont notées dans le groupe d'historique ouvert.
        ''' </summary>
        Friend Sub Enregistrer()
            _colTachesPortee = Nothing
            For Each l_oGestion As claAppGestionTacheMarqueur In _dicMarqueurs.Values
                If Not l_oGestion.EstCharger Then Continue For
                Dim l_blnModifie As Boolean = l_oGestion.EstModifie
                If l_oGestion.EstNouveau Then
                    If Not (Not l_oGestion.Enregistrement.IsFLAG_ACTIFNull AndAlso l_oGestion.Enregistrement.FLAG_ACTIF) Then Continue For
                    l_oGestion.Enregistrement.ID_TACHE = _oTache.Identifiant
                    If Not l_oGestion.Valider() OrElse Not l_oGestion.Enregistrer() Then Continue For
                    _oTache.f_Historiser(eTypeActionModification.Creation, eTypeElementModification.Marqueur, l_oGestion.Enregistrement)
                ElseIf l_blnModifie Then
                    If Not l_oGestion.Valider() OrElse Not l_oGestion.Enregistrer() Then Continue For
                Else
                    Continue For
                End If
                f_Propager_Portee(l_oGestion.Enregistrement)
            Next
        End Sub

        ''' <summary>
        ''' Recopie l'état du marqueur sur les autres tâches de même valeur de l'entité de portée.
        ''' </summary>
        Private Sub f_Propager_Portee(ByVal p_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow)
            Dim l_oConfig As dsConfigMarqueur.CONFIG_MARQUEURRow = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(p_oMarqueur.NUM_MARQUEUR)
            If l_oConfig Is Nothing OrElse l_oConfig.IsFLAG_PORTEE_ETENDUENull OrElse Not l_oConfig.FLAG_PORTEE_ETENDUE Then Exit Sub
            Dim l_intEntite As Integer = If(l_oConfig.IsNUM_ENTITE_PORTEENull, 0, l_oConfig.NUM_ENTITE_PORTEE)
            If l_intEntite < 1 OrElse l_intEntite > 10 Then Exit Sub
            Dim l_strValeur As String = _oTache.get_Code_Entite(l_intEntite)
            If l_strValeur.Length = 0 Then Exit Sub
            If _colTachesPortee Is Nothing Then _colTachesPortee = New List(Of dsTache.TACHERow)

            For Each l_oTache As dsTache.TACHERow In _oPlanning.dsTache.TACHE.Select("COD_ENTITE_" & l_intEntite.ToString & " = '" & l_strValeur.Replace("'", "''") & "'", "", DataViewRowState.CurrentRows)
                If l_oTache.ID_TACHE = _oTache.Identifiant Then Continue For
                Dim l_oLigne As dsTacheMarqueur.TACHE_MARQUEURRow = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHENUM_MARQUEUR(l_oTache.ID_TACHE, p_oMarqueur.NUM_MARQUEUR)
                If l_oLigne Is Nothing Then
                    l_oLigne = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.NewTACHE_MARQUEURRow
                    l_oLigne.ItemArray = p_oMarqueur.ItemArray
                    l_oLigne.ID_TACHE = l_oTache.ID_TACHE
                    _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.AddTACHE_MARQUEURRow(l_oLigne)
                    _oTache.f_Historiser(eTypeActionModification.Creation, eTypeElementModification.Marqueur, l_oLigne)
                Else
                    _oTache.f_Historiser(eTypeActionModification.Modification, eTypeElementModification.Marqueur, l_oLigne)
                    Dim l_tabValeurs() As Object = p_oMarqueur.ItemArray
                    l_tabValeurs(_oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.ID_TACHEColumn.Ordinal) = l_oTache.ID_TACHE
                    l_oLigne.ItemArray = l_tabValeurs
                End If
                _colTachesPortee.Add(l_oTache)
            Next
        End Sub

        ''' <summary>
        ''' Abandonne les changements des marqueurs.
        ''' </summary>
        Friend Sub Annuler()
            For Each l_oGestion As claAppGestionTacheMarqueur In _dicMarqueurs.Values
                l_oGestion.Annuler()
            Next
            _dicMarqueurs.Clear()
        End Sub

#End Region

    End Class

End Namespace
