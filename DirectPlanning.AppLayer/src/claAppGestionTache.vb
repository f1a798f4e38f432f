Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Gestion d'une tâche du planning (table TACHE) : création avec les valeurs par défaut,
    ''' chargement, duplication, subdivision, report, états (planifiée / à planifier, terminée,
    ''' verrouillée), ressource et opération, entités, éléments techniques et marqueurs de la
    ''' tâche. Les lignes liées (éléments techniques, marqueurs) suivent la tâche à
    ''' l'enregistrement et sont notées dans le groupe d'historique ouvert par l'appelant.
    ''' </summary>
    Partial Public Class claAppGestionTache
        Inherits claAppGestionRoot

#Region "Variables"

        ' Une nouvelle tâche prend le premier identifiant libre à l'enregistrement
        Private _blnGestionAutomatiqueIdentifiant As Boolean = True
        Private _oRestrictions As New claRestrictionsTache
        Private _colMarqueurs As claColGestionMarqueurs
        ' Eléments techniques d'une nouvelle tâche (numéro -> code), ajoutés à l'enregistrement
        Private _dicElementsNouveaux As New SortedDictionary(Of Integer, String)
        ' Retours arrière des éléments techniques changés depuis le dernier enregistrement
        Private _colRetoursElements As New List(Of Action)
        Private _blnASupprimer As Boolean
        ' Méthode de calcul du restant (0 : non choisie)
        Private _intMethodeCalculRestant As Integer
        ' Contraintes saisies au chargement (pour les indicateurs "modifiée")
        Private _oDebutSaisieCharge As Object
        Private _oFinSaisieCharge As Object

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            MyBase.New(p_oBag, p_oPlanning)
        End Sub

#End Region

#Region "Table et enregistrement"

        Protected Overrides ReadOnly Property Table() As DataTable
            Get
                Return _oPlanning.dsTache.TACHE
            End Get
        End Property

        Public Shadows ReadOnly Property Enregistrement() As dsTache.TACHERow
            Get
                Return CType(MyBase.Enregistrement, dsTache.TACHERow)
            End Get
        End Property

#End Region

#Region "Chargement, création, duplication"

        ''' <summary>
        ''' Charge la tâche d'identifiant p_tabCle(0) ; p_tabCle(1) à False charge sans message
        ''' (la raison reste dans Dernier_Message).
        ''' </summary>
        Public Overrides Function Charger(ByVal ParamArray p_tabCle() As Object) As Boolean
            Decharger()
            Dim l_blnMessage As Boolean = (p_tabCle Is Nothing OrElse p_tabCle.Length < 2 OrElse CBool(p_tabCle(1)))
            If p_tabCle Is Nothing OrElse p_tabCle.Length = 0 OrElse p_tabCle(0) Is Nothing OrElse IsDBNull(p_tabCle(0)) OrElse Not IsNumeric(p_tabCle(0)) Then
                f_Message_Optionnel("Identifiant de tâche absent ou invalide.", l_blnMessage)
                Return False
            End If
            Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(p_tabCle(0)))
            If l_oTache Is Nothing Then
                f_Message_Optionnel("La tâche n° " & CInt(p_tabCle(0)).ToString & " n'existe pas.", l_blnMessage)
                Return False
            End If
            f_Normaliser(l_oTache)
            f_Charger_Enregistrement(l_oTache)
            f_Initialiser_Chargement()
            Return True
        End Function

        ''' <summary>
        ''' Prépare une nouvelle tâche avec les valeurs par défaut du planning : planifiée, sur la
        ''' première ressource permise, commençant maintenant, avec la durée de passage par défaut
        ''' du registre. Les paramètres ne sont pas lus.
        ''' </summary>
        Public Overrides Function Ajouter(ByVal ParamArray p_tabParametres() As Object) As Boolean
            Decharger()
            Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.InitNewRow(0)
            l_oTache.FLAG_TACHE_A_PLANIFIER = False
            l_oTache.FLAG_TACHE_VERROUILLEE = False
            l_oTache.DEGRE_AVANCEMENT = 0
            l_oTache.SUP_A_CONTROLER = 0
            l_oTache.DUREE_PASSAGE_PREVUE = CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.General, SysRegistre.eSousChapitreSysRegistre_General.Taches, SysRegistre.eCleSysRegistre_Taches.DUREE_TACHE_CREEE_DEFAUT))
            l_oTache.DATE_DEBUT_TACHE = Now.AddSeconds(-Now.Second).AddMilliseconds(-Now.Millisecond)
            f_Initialiser_Valeurs(l_oTache)
            f_Charger_Enregistrement(l_oTache)
            f_Initialiser_Chargement()
            Dim l_strRessource As String = f_Ressource_Par_Defaut()
            If l_strRessource.Length > 0 Then f_Affecter_Ressource(l_strRessource)
            f_Actualiser_Durees()
            Return True
        End Function

        ''' <summary>
        ''' Prépare une nouvelle tâche copie de la tâche d'identifiant p_tabParametres(0) (à
        ''' défaut, de la tâche chargée) : nouvel identifiant, sans identifiant ERP, non commencée,
        ''' non verrouillée, sans alerte ; ses éléments techniques et ses marqueurs sont copiés.
        ''' </summary>
        Public Overrides Function Dupliquer(ByVal ParamArray p_tabParametres() As Object) As Boolean
            Dim l_oSource As dsTache.TACHERow = Enregistrement
            If p_tabParametres IsNot Nothing AndAlso p_tabParametres.Length > 0 AndAlso IsNumeric(p_tabParametres(0)) Then
                l_oSource = _oPlanning.dsTache.TACHE.FindByID_TACHE(CInt(p_tabParametres(0)))
            End If
            If l_oSource Is Nothing OrElse l_oSource.RowState = DataRowState.Deleted Then
                f_Message("La tâche à dupliquer n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            Dim l_tabValeurs() As Object = l_oSource.ItemArray
            Dim l_colElements As New List(Of dsTache.TACHE_ELEMENT_TECHNIQUERow)(l_oSource.GetTACHE_ELEMENT_TECHNIQUERows)
            Dim l_tabMarqueurs() As dsTacheMarqueur.TACHE_MARQUEURRow = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(l_oSource.ID_TACHE)

            Decharger()
            Dim l_oTache As dsTache.TACHERow = _oPlanning.dsTache.TACHE.InitNewRow(0)
            Dim l_intId As Integer = l_oTache.ID_TACHE
            l_oTache.ItemArray = l_tabValeurs
            l_oTache.ID_TACHE = l_intId
            l_oTache.ID_TACHE_ERP = String.Empty
            l_oTache.DEGRE_AVANCEMENT = 0
            l_oTache.QTE_REALISEE = 0
            l_oTache.DUREE_PASSAGE_REALISEE = 0
            l_oTache.DUREE_REGLAGE_REALISEE = 0
            l_oTache.DUREE_ARRETS_REALISEE = 0
            l_oTache.FLAG_TACHE_VERROUILLEE = False
            l_oTache.NUM_ALERTE_TACHE = 0
            l_oTache.NUM_ALERTE_CYCLE = 0
            l_oTache.SUP_A_CONTROLER = 0
            f_Charger_Enregistrement(l_oTache)
            f_Initialiser_Chargement()

            For Each l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow In l_colElements
                If l_oElement.RowState = DataRowState.Deleted OrElse l_oElement.IsCOD_ELEMENT_TECHNIQUENull Then Continue For
                _dicElementsNouveaux(l_oElement.NUM_ELEMENT_TECHNIQUE) = l_oElement.COD_ELEMENT_TECHNIQUE
            Next
            _colMarqueurs.Copier(l_tabMarqueurs)
            Return True
        End Function

        ''' <summary>
        ''' Crée la subdivision 2 de la tâche p_intIdTache : une copie (Dupliquer) que le
        ''' formulaire de subdivision répartit ensuite. Si la tâche d'origine a un identifiant ERP,
        ''' la subdivision prend le suivant libre ("OF12-2"...) et p_strIdErpOrigine reçoit celui
        ''' que l'origine doit prendre ("OF12-1") quand elle n'en portait pas encore.
        ''' </summary>
        Public Function Subdiviser(ByVal p_intIdTache As Integer, ByRef p_strIdErpOrigine As String) As Boolean
            p_strIdErpOrigine = String.Empty
            Dim l_oOrigine As dsTache.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(p_intIdTache)
            If l_oOrigine Is Nothing Then
                f_Message("La tâche n° " & p_intIdTache.ToString & " n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            If Not l_oOrigine.IsDEGRE_AVANCEMENTNull AndAlso l_oOrigine.DEGRE_AVANCEMENT >= 100 Then
                f_Message("La tâche est terminée.", MessageBoxIcon.Error)
                Return False
            End If
            If Not Dupliquer(p_intIdTache) Then Return False

            Dim l_strErp As String = If(l_oOrigine.IsID_TACHE_ERPNull, String.Empty, l_oOrigine.ID_TACHE_ERP.Trim)
            If l_strErp.Length > 0 AndAlso l_strErp <> "0" Then
                Dim l_strBase As String = l_strErp
                Dim l_oMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(l_strErp, "^(.*)-(\d+)$")
                If l_oMatch.Success Then
                    l_strBase = l_oMatch.Groups(1).Value
                Else
                    p_strIdErpOrigine = l_strBase & "-1"
                End If
                Dim l_intNumero As Integer = 2
                Do While _oPlanning.dsTache.TACHE.Select("ID_TACHE_ERP = '" & (l_strBase & "-" & l_intNumero.ToString).Replace("'", "''") & "'", "", DataViewRowState.CurrentRows).Length > 0
                    l_intNumero += 1
                Loop
                Enregistrement.ID_TACHE_ERP = l_strBase & "-" & l_intNumero.ToString
            End If
            Return True
        End Function

        ''' <summary>
        ''' Marque la tâche pour suppression : ses éléments techniques et ses marqueurs partent
        ''' avec elle à l'enregistrement.
        ''' </summary>
        Public Overrides Function Supprimer() As Boolean
            If Not MyBase.Supprimer() Then Return False
            _blnASupprimer = True
            Return True
        End Function

        ''' <summary>
        ''' Oublie la tâche ; ce qui n'a pas été enregistré est abandonné.
        ''' </summary>
        Public Overrides Sub Decharger()
            If EstCharger AndAlso Not EstNouveau AndAlso Controle_Modifications() Then Annuler()
            MyBase.Decharger()
            _colMarqueurs = Nothing
            _dicElementsNouveaux.Clear()
            _colRetoursElements.Clear()
            _blnASupprimer = False
            _intMethodeCalculRestant = 0
            _oDebutSaisieCharge = Nothing
            _oFinSaisieCharge = Nothing
            f_Vider_Gamme()
        End Sub

        Private Sub f_Initialiser_Chargement()
            _colMarqueurs = New claColGestionMarqueurs(_oBag, _oPlanning, Me)
            _oDebutSaisieCharge = Enregistrement("DATE_DEBUT_PLUS_TOT_SAISIE")
            _oFinSaisieCharge = Enregistrement("DATE_FIN_PLUS_TARD_SAISIE")
        End Sub

        ''' <summary>
        ''' Première ressource (dans l'ordre) que les restrictions permettent, ou "".
        ''' </summary>
        Private Function f_Ressource_Par_Defaut() As String
            For Each l_oRessource As dsRessource.RESSOURCERow In _oPlanning.dsRessource.RESSOURCE.Select("", "ORDRE, COD_RESSOURCE", DataViewRowState.CurrentRows)
                If _oRestrictions.Ressource_Permise(l_oRessource) Then Return l_oRessource.COD_RESSOURCE
            Next
            Return String.Empty
        End Function

        Private Sub f_Message_Optionnel(ByVal p_strMessage As String, ByVal p_blnAfficher As Boolean)
            Dim l_blnActif As Boolean = Active_Evenement_Message
            If Not p_blnAfficher Then Active_Evenement_Message = False
            f_Message(p_strMessage, MessageBoxIcon.Error)
            Active_Evenement_Message = l_blnActif
        End Sub

#End Region

#Region "Validation et enregistrement"

        ''' <summary>
        ''' Contrôles d'une tâche : une ressource (à planifier ou non) et une opération connues,
        ''' contraintes saisies cohérentes (eTypeErreur.Contrainte), arrêts pas plus longs que le
        ''' passage réalisé (eTypeErreur.DureeRestante). Une nouvelle tâche dont l'identifiant est
        ''' pris en prend un libre quand la gestion automatique des identifiants est active.
        ''' </summary>
        Public Overrides Function Valider(Optional ByRef p_intErreur As Integer = 0) As Boolean
            If EstNouveau AndAlso _blnGestionAutomatiqueIdentifiant AndAlso Not _blnASupprimer _
               AndAlso _oPlanning.dsTache.TACHE.FindByID_TACHE(Enregistrement.ID_TACHE) IsNot Nothing Then
                Enregistrement.ID_TACHE = _oPlanning.dsTache.TACHE.InitNewRow(0).ID_TACHE
            End If
            Return MyBase.Valider(p_intErreur)
        End Function

        Protected Overrides Function f_Controler(ByRef p_intErreur As Integer) As Boolean
            If _blnASupprimer Then Return True
            With Enregistrement
                If Code_Ressource.Length = 0 Then
                    p_intErreur = eTypeErreur.aucune
                    f_Message("Une tâche doit être placée sur une ressource.", MessageBoxIcon.Error)
                    Return False
                End If
                If Not .IsCOD_RESSOURCENull AndAlso .COD_RESSOURCE.Length > 0 AndAlso _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(.COD_RESSOURCE) Is Nothing Then
                    p_intErreur = eTypeErreur.aucune
                    f_Message("La ressource '" & .COD_RESSOURCE & "' n'existe pas.", MessageBoxIcon.Error)
                    Return False
                End If
                If Not .IsCOD_ACTIVITENull AndAlso .COD_ACTIVITE.Length > 0 AndAlso _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(.COD_ACTIVITE) Is Nothing Then
                    p_intErreur = eTypeErreur.aucune
                    f_Message("L'opération '" & .COD_ACTIVITE & "' n'existe pas.", MessageBoxIcon.Error)
                    Return False
                End If
                If Not .IsDATE_DEBUT_PLUS_TOT_SAISIENull AndAlso Not .IsDATE_FIN_PLUS_TARD_SAISIENull _
                   AndAlso .DATE_DEBUT_PLUS_TOT_SAISIE > .DATE_FIN_PLUS_TARD_SAISIE Then
                    p_intErreur = eTypeErreur.Contrainte
                    f_Message("La date de début au plus tôt imposée (" & .DATE_DEBUT_PLUS_TOT_SAISIE.ToString("g") & _
                              ") est postérieure à la date de fin au plus tard imposée (" & .DATE_FIN_PLUS_TARD_SAISIE.ToString("g") & ").", MessageBoxIcon.Error)
                    Return False
                End If
                If Duree_Arrets_Realise > Duree_Passage_Realise Then
                    p_intErreur = eTypeErreur.DureeRestante
                    f_Message("Le temps d'arrêts saisi ne peut pas être supérieur au temps de passage réalisé.", MessageBoxIcon.Error)
                    Return False
                End If
            End With
            Return True
        End Function

        ''' <summary>
        ''' Reporte la tâche dans le planning avec ses éléments techniques et ses marqueurs ; une
        ''' suppression les retire avec elle, ainsi que les liens qui la touchent encore. Les lignes
        ''' liées ajoutées ou retirées sont notées dans le groupe d'historique ouvert.
        ''' </summary>
        Public Overrides Function Enregistrer() As Boolean
            If Not EstCharger OrElse Lecture_Seule Then Return False
            If _blnASupprimer Then
                Dim l_intId As Integer = Enregistrement.ID_TACHE
                If Enregistrement.RowState <> DataRowState.Detached Then
                    For Each l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow In Enregistrement.GetTACHE_ELEMENT_TECHNIQUERows
                        f_Supprimer_Ligne(l_oElement, eTypeElementModification.ElementTechnique)
                    Next
                    For Each l_oMarqueur As dsTacheMarqueur.TACHE_MARQUEURRow In _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.FindByID_TACHE(l_intId)
                        f_Supprimer_Ligne(l_oMarqueur, eTypeElementModification.Marqueur)
                    Next
                    For Each l_oLien As dsLien.LIENRow In _oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCE(l_intId).Concat(_oPlanning.dsLien.LIEN.FindByID_TACHE_DESTINATION(l_intId))
                        _oPlanning.ColModifLiens.Add(New claModifLien(l_oLien.ID_TACHE_SOURCE, l_oLien.ID_TACHE_DESTINATION, l_oLien.TYPE_LIEN, eTypeActionModification.Suppression))
                        f_Supprimer_Ligne(l_oLien, eTypeElementModification.Lien)
                    Next
                End If
                Return MyBase.Enregistrer()
            End If

            f_Actualiser_Durees()
            Dim l_blnNouveau As Boolean = EstNouveau
            If Not MyBase.Enregistrer() Then Return False
            If l_blnNouveau Then
                For Each l_oPaire As KeyValuePair(Of Integer, String) In _dicElementsNouveaux
                    f_Ecrire_Element_Technique(l_oPaire.Key, l_oPaire.Value)
                Next
                _dicElementsNouveaux.Clear()
            End If
            _colRetoursElements.Clear()
            _colMarqueurs.Enregistrer()
            _oDebutSaisieCharge = Enregistrement("DATE_DEBUT_PLUS_TOT_SAISIE")
            _oFinSaisieCharge = Enregistrement("DATE_FIN_PLUS_TARD_SAISIE")
            Return True
        End Function

        ''' <summary>
        ''' Abandonne les changements de la tâche et de ses marqueurs.
        ''' </summary>
        Public Overrides Sub Annuler()
            If _colMarqueurs IsNot Nothing Then _colMarqueurs.Annuler()
            For i As Integer = _colRetoursElements.Count - 1 To 0 Step -1
                _colRetoursElements(i).Invoke()
            Next
            _colRetoursElements.Clear()
            _blnASupprimer = False
            MyBase.Annuler()
        End Sub

        ''' <summary>
        ''' Vrai si la tâche ou l'un de ses marqueurs a changé depuis le chargement.
        ''' </summary>
        Public Function Controle_Modifications() As Boolean
            Return EstModifie OrElse _dicElementsNouveaux.Count > 0 OrElse _colRetoursElements.Count > 0 OrElse (_colMarqueurs IsNot Nothing AndAlso _colMarqueurs.EstModifie)
        End Function

        ''' <summary>
        ''' Note dans le groupe d'historique ouvert la création ou la suppression d'une ligne liée
        ''' à la tâche.
        ''' </summary>
        Friend Sub f_Historiser(ByVal p_eAction As eTypeActionModification, ByVal p_eElement As eTypeElementModification, ByVal p_oLigne As DataRow)
            If Not _oPlanning.Historique.Groupe_En_Cours Then Exit Sub
            Dim l_oElement As New claAppHistorique
            l_oElement.Initialiser(p_eAction, p_eElement, p_oLigne)
            _oPlanning.Historique.Ajouter_Element(l_oElement)
        End Sub

        Private Sub f_Supprimer_Ligne(ByVal p_oLigne As DataRow, ByVal p_eElement As eTypeElementModification)
            If p_oLigne.RowState = DataRowState.Deleted OrElse p_oLigne.RowState = DataRowState.Detached Then Exit Sub
            f_Historiser(eTypeActionModification.Suppression, p_eElement, p_oLigne)
            p_oLigne.Delete()
        End Sub

#End Region

#Region "Identité"

        Public ReadOnly Property Identifiant() As Integer
            Get
                Return Enregistrement.ID_TACHE
            End Get
        End Property

        Public Property Identifiant_ERP() As String
            Get
                If Enregistrement.IsID_TACHE_ERPNull Then Return String.Empty
                Return Enregistrement.ID_TACHE_ERP
            End Get
            Set(ByVal value As String)
                Enregistrement.ID_TACHE_ERP = If(value, String.Empty)
            End Set
        End Property

        Public Property Libelle() As String
            Get
                If Enregistrement.IsLIB_TACHENull Then Return String.Empty
                Return Enregistrement.LIB_TACHE
            End Get
            Set(ByVal value As String)
                Enregistrement.LIB_TACHE = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Notes de la tâche (texte riche).
        ''' </summary>
        Public Property Notes() As String
            Get
                If Enregistrement.IsMEMO_TACHENull Then Return String.Empty
                Return Enregistrement.MEMO_TACHE
            End Get
            Set(ByVal value As String)
                Enregistrement.MEMO_TACHE = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' A False, une nouvelle tâche garde l'identifiant qu'on lui donne (celui du noeud du
        ''' Gantt) ; à True elle prend le premier libre si le sien est pris.
        ''' </summary>
        Public Property GestionAutomatiqueIndentifiant() As Boolean
            Get
                Return _blnGestionAutomatiqueIdentifiant
            End Get
            Set(ByVal value As Boolean)
                _blnGestionAutomatiqueIdentifiant = value
            End Set
        End Property

        ''' <summary>
        ''' Restrictions de l'affichage actif (groupes, ressources, tâches à planifier, horizon)
        ''' que suivent la ressource par défaut et la navigation entre tâches.
        ''' </summary>
        Public ReadOnly Property Restrictions() As claRestrictionsTache
            Get
                Return _oRestrictions
            End Get
        End Property

        Public ReadOnly Property ColGestionMarqueurs() As claColGestionMarqueurs
            Get
                Return _colMarqueurs
            End Get
        End Property

#End Region

#Region "Etats"

        ''' <summary>
        ''' Tâche à planifier (hors planning, dans la zone des tâches à planifier).
        ''' </summary>
        Public ReadOnly Property A_Planifier() As Boolean
            Get
                Return Not Enregistrement.IsFLAG_TACHE_A_PLANIFIERNull AndAlso Enregistrement.FLAG_TACHE_A_PLANIFIER
            End Get
        End Property

        Public Function Est_Planifier() As Boolean
            Return Not A_Planifier
        End Function

        ''' <summary>
        ''' La tâche passe dans le planning ; refusé pour une tâche verrouillée.
        ''' </summary>
        Public Function Planifier() As Boolean
            Return f_Changer_A_Planifier(False)
        End Function

        ''' <summary>
        ''' La tâche sort du planning (à planifier) ; refusé pour une tâche verrouillée.
        ''' </summary>
        Public Function Non_Planifier() As Boolean
            Return f_Changer_A_Planifier(True)
        End Function

        Private Function f_Changer_A_Planifier(ByVal p_blnAPlanifier As Boolean) As Boolean
            If A_Planifier = p_blnAPlanifier Then Return True
            If Verrouiller Then
                f_Message("La tâche n° " & Identifiant.ToString & " est verrouillée : elle ne peut pas changer de mode de planification.", MessageBoxIcon.Warning)
                Return False
            End If
            Enregistrement.FLAG_TACHE_A_PLANIFIER = p_blnAPlanifier
            f_Recalculer_Dates()
            Return True
        End Function

        ''' <summary>
        ''' Tâche verrouillée : ses dates et sa ressource ne bougent plus. Une tâche à planifier ne
        ''' peut pas être verrouillée (la valeur reste alors inchangée et Dernier_Message dit
        ''' pourquoi).
        ''' </summary>
        Public Property Verrouiller() As Boolean
            Get
                Return Not Enregistrement.IsFLAG_TACHE_VERROUILLEENull AndAlso Enregistrement.FLAG_TACHE_VERROUILLEE
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso A_Planifier Then
                    f_Message("La tâche n° " & Identifiant.ToString & " est à planifier : elle ne peut pas être verrouillée.", MessageBoxIcon.Warning)
                    Exit Property
                End If
                Enregistrement.FLAG_TACHE_VERROUILLEE = value
            End Set
        End Property

        ''' <summary>
        ''' Etat d'avancement en pour cent (ramené entre 0 et 100).
        ''' </summary>
        Public Property Etat_Avancement() As Short
            Get
                If Enregistrement.IsDEGRE_AVANCEMENTNull Then Return 0
                Return CShort(Enregistrement.DEGRE_AVANCEMENT)
            End Get
            Set(ByVal value As Short)
                Dim l_intValeur As Integer = Math.Max(0, Math.Min(100, CInt(value)))
                If Etat_Avancement = l_intValeur Then Exit Property
                Enregistrement.DEGRE_AVANCEMENT = l_intValeur
                f_Actualiser_Durees()
            End Set
        End Property

        ''' <summary>
        ''' La tâche est terminée : avancement à 100 %, quantité réalisée au moins égale à la
        ''' quantité prévue.
        ''' </summary>
        Public Sub Terminer()
            If Quantite_Realisee < Quantite_Prevue Then Enregistrement.QTE_REALISEE = Quantite_Prevue
            Etat_Avancement = 100
        End Sub

        ''' <summary>
        ''' La tâche n'est plus terminée : son avancement revient à celui de la quantité réalisée
        ''' (0 sans quantité).
        ''' </summary>
        Public Sub Non_Terminer()
            If Etat_Avancement < 100 Then Exit Sub
            Dim l_intAvancement As Integer = 0
            If Quantite_Prevue > 0 AndAlso Quantite_Realisee < Quantite_Prevue Then l_intAvancement = CInt(Fix(Quantite_Realisee * 100 / Quantite_Prevue))
            Etat_Avancement = CShort(l_intAvancement)
        End Sub

#End Region

#Region "Ressource, groupe, opération"

        Public ReadOnly Property Code_Ressource() As String
            Get
                If Enregistrement.IsCOD_RESSOURCENull Then Return String.Empty
                Return Enregistrement.COD_RESSOURCE
            End Get
        End Property

        Public ReadOnly Property Code_Activite() As String
            Get
                If Enregistrement.IsCOD_ACTIVITENull Then Return String.Empty
                Return Enregistrement.COD_ACTIVITE
            End Get
        End Property

        ''' <summary>
        ''' Ressource de la tâche, chargée (EstCharger faux sans ressource).
        ''' </summary>
        Public ReadOnly Property Ressource() As claAppGestionRessource
            Get
                Return f_Gestion_Chargee(New claAppGestionRessource(_oBag, _oPlanning), Code_Ressource)
            End Get
        End Property

        ''' <summary>
        ''' Groupe (section) de la ressource de la tâche.
        ''' </summary>
        Public ReadOnly Property GroupeRessource() As claAppGestionGroupeRessource
            Get
                Dim l_oRessource As dsRessource.RESSOURCERow = f_Ligne_Ressource()
                Dim l_strGroupe As String = If(l_oRessource Is Nothing, String.Empty, f_Texte(l_oRessource("COD_GROUPE_RESSOURCE")))
                Return f_Gestion_Chargee(New claAppGestionGroupeRessource(_oBag, _oPlanning), l_strGroupe)
            End Get
        End Property

        ''' <summary>
        ''' Opération de la tâche (EstCharger faux sans opération).
        ''' </summary>
        Public ReadOnly Property Activite() As claAppGestionActivite
            Get
                Return f_Gestion_Chargee(New claAppGestionActivite(_oBag, _oPlanning), Code_Activite)
            End Get
        End Property

        ''' <summary>
        ''' Objet de gestion chargé sur p_strCode, sans message (EstCharger faux sans code).
        ''' </summary>
        Private Shared Function f_Gestion_Chargee(Of T As claAppGestionRoot)(ByVal p_oGestion As T, ByVal p_strCode As String) As T
            p_oGestion.Active_Evenement_Message = False
            If p_strCode.Length > 0 Then p_oGestion.Charger(p_strCode)
            Return p_oGestion
        End Function

        ''' <summary>
        ''' Libellé de l'unité d'oeuvre de la ressource ("" sans unité d'oeuvre).
        ''' </summary>
        Public ReadOnly Property Libelle_Unite_Oeuvre() As String
            Get
                Dim l_oUnite As dsRessource.UNITE_OEUVRERow = f_Unite_Oeuvre(f_Ligne_Ressource())
                If l_oUnite Is Nothing OrElse l_oUnite.IsLIB_UNITE_OEUVRENull Then Return String.Empty
                Return l_oUnite.LIB_UNITE_OEUVRE
            End Get
        End Property

        ''' <summary>
        ''' Mode de passage de la tâche : passage unique sans unité d'oeuvre sur la ressource,
        ''' unité d'oeuvre sans opération, opération incompatible avec la ressource, ou opération
        ''' compatible (cadence connue).
        ''' </summary>
        Public ReadOnly Property Mode() As eTachePassageMode
            Get
                Dim l_oRessource As dsRessource.RESSOURCERow = f_Ligne_Ressource()
                If f_Unite_Oeuvre(l_oRessource) Is Nothing Then Return eTachePassageMode.Passage_Unique
                If Code_Activite.Length = 0 Then Return eTachePassageMode.Unite_Oeuvre
                If f_Ligne_Activite_Ressource(Code_Activite, l_oRessource.COD_RESSOURCE) Is Nothing Then Return eTachePassageMode.Unite_Oeuvre_Quantite_Variable
                Return eTachePassageMode.Unite_Oeuvre_Set
            End Get
        End Property

        ''' <summary>
        ''' Avertissements du passage de la tâche sur la ressource p_strCode (cumulés dans
        ''' p_tabAvertissements, 7 cases, dans l'ordre de frmAvertissementTache : machine non
        ''' compatible, quantité perdue, opération perdue, unité d'oeuvre différente, changement de
        ''' groupe, tâche commencée, durées imposées à recalculer ou garder). Faux s'il y en a un.
        ''' </summary>
        Public Function Message_Change_Ressource(ByVal p_strCode As String, ByRef p_tabAvertissements() As Boolean) As Boolean
            If p_tabAvertissements Is Nothing OrElse p_tabAvertissements.Length < 7 Then
                Dim l_tab(6) As Boolean
                If p_tabAvertissements IsNot Nothing Then Array.Copy(p_tabAvertissements, l_tab, p_tabAvertissements.Length)
                p_tabAvertissements = l_tab
            End If
            Dim l_oCible As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(If(p_strCode, String.Empty))
            If l_oCible Is Nothing OrElse l_oCible.COD_RESSOURCE = Code_Ressource Then Return True

            Dim l_tabTache(6) As Boolean
            Dim l_oActuelle As dsRessource.RESSOURCERow = f_Ligne_Ressource()
            Dim l_oUniteCible As dsRessource.UNITE_OEUVRERow = f_Unite_Oeuvre(l_oCible)
            If Code_Activite.Length > 0 AndAlso l_oUniteCible IsNot Nothing Then
                If f_Ligne_Activite_Ressource(Code_Activite, l_oCible.COD_RESSOURCE) Is Nothing Then
                    l_tabTache(0) = True
                ElseIf Imposer_Duree_Passage_Prevue OrElse Imposer_Duree_Reglage_Prevue Then
                    l_tabTache(6) = True
                End If
            End If
            If l_oUniteCible Is Nothing Then
                If Quantite_Prevue > 0 Then l_tabTache(1) = True
                If Code_Activite.Length > 0 Then l_tabTache(2) = True
            ElseIf l_oActuelle IsNot Nothing AndAlso f_Unite_Oeuvre(l_oActuelle) IsNot Nothing _
                   AndAlso f_Unite_Oeuvre(l_oActuelle).COD_UNITE_OEUVRE <> l_oUniteCible.COD_UNITE_OEUVRE Then
                l_tabTache(3) = True
            End If
            If l_oActuelle IsNot Nothing AndAlso f_Texte(l_oActuelle("COD_GROUPE_RESSOURCE")) <> f_Texte(l_oCible("COD_GROUPE_RESSOURCE")) Then l_tabTache(4) = True
            If Etat_Avancement > 0 Then l_tabTache(5) = True

            Dim l_blnSansAvertissement As Boolean = True
            For i As Integer = 0 To 6
                If l_tabTache(i) Then
                    p_tabAvertissements(i) = True
                    l_blnSansAvertissement = False
                End If
            Next
            Return l_blnSansAvertissement
        End Function

        ''' <summary>
        ''' Passe la tâche sur la ressource p_strCode ("" : sans ressource). Avec p_blnControler,
        ''' une ressource hors des restrictions est refusée. Sur une ressource sans unité
        ''' d'oeuvre, la quantité et l'opération sont perdues ; sur une machine incompatible avec
        ''' l'opération, les durées sont gardées ; sinon les durées non imposées sont recalculées,
        ''' et les imposées aussi quand p_eReponse vaut Yes.
        ''' </summary>
        Public Function ChangeCodeRessource(ByVal p_strCode As String, Optional ByVal p_blnControler As Boolean = True, _
                                            Optional ByVal p_eReponse As DialogResult = DialogResult.No) As Boolean
            p_strCode = If(p_strCode, String.Empty).Trim
            If p_strCode.Length = 0 Then
                Enregistrement.SetCOD_RESSOURCENull()
                Enregistrement.SetCOD_GROUPE_RESSOURCENull()
                f_Recalculer_Dates()
                Return True
            End If
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_strCode)
            If l_oRessource Is Nothing Then
                f_Message("La ressource '" & p_strCode & "' n'existe pas.", MessageBoxIcon.Error)
                Return False
            End If
            If p_blnControler AndAlso Not _oRestrictions.Ressource_Permise(l_oRessource) Then
                f_Message("La ressource '" & p_strCode & "' n'est pas dans l'affichage actif.", MessageBoxIcon.Error)
                Return False
            End If
            If p_strCode = Code_Ressource Then Return True

            f_Affecter_Ressource(p_strCode)
            If f_Unite_Oeuvre(l_oRessource) Is Nothing Then
                Enregistrement.QTE_PREVUE = 0
                Enregistrement.SetCOD_ACTIVITENull()
            ElseIf Code_Activite.Length = 0 OrElse f_Ligne_Activite_Ressource(Code_Activite, p_strCode) IsNot Nothing Then
                If p_eReponse = DialogResult.Yes Then
                    Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE = False
                    Enregistrement.FLAG_DUREE_REGLAGE_PREVUE_IMPOSEE = False
                End If
                f_Recalculer_Durees_Automatiques()
            End If
            f_Actualiser_Durees()
            Return True
        End Function

        ''' <summary>
        ''' Ressource, groupe et calendrier de la tâche.
        ''' </summary>
        Private Sub f_Affecter_Ressource(ByVal p_strCode As String)
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(p_strCode)
            Enregistrement.COD_RESSOURCE = p_strCode
            If l_oRessource Is Nothing Then Exit Sub
            Enregistrement("COD_GROUPE_RESSOURCE") = l_oRessource("COD_GROUPE_RESSOURCE")
            Enregistrement("SUP_COD_CALENDRIER") = l_oRessource("COD_CALENDRIER")
        End Sub

        ''' <summary>
        ''' Change l'opération de la tâche ("" : sans opération) ; les durées non imposées sont
        ''' recalculées. Refusé pour une opération inconnue ou sur une ressource sans unité
        ''' d'oeuvre.
        ''' </summary>
        Public Function ChangeCodeActivite(ByVal p_strCode As String) As Boolean
            p_strCode = If(p_strCode, String.Empty).Trim
            If p_strCode = Code_Activite Then Return True
            If p_strCode.Length = 0 Then
                Enregistrement.SetCOD_ACTIVITENull()
            Else
                If _oPlanning.dsActivite.ACTIVITE.FindByCOD_ACTIVITE(p_strCode) Is Nothing Then
                    f_Message("L'opération '" & p_strCode & "' n'existe pas.", MessageBoxIcon.Error)
                    Return False
                End If
                If f_Unite_Oeuvre(f_Ligne_Ressource()) Is Nothing Then
                    f_Message("La ressource de la tâche n'a pas d'unité d'oeuvre : aucune opération ne peut lui être affectée.", MessageBoxIcon.Error)
                    Return False
                End If
                Enregistrement.COD_ACTIVITE = p_strCode
            End If
            f_Recalculer_Durees_Automatiques()
            f_Actualiser_Durees()
            Return True
        End Function

        Friend Function f_Ligne_Ressource() As dsRessource.RESSOURCERow
            If Code_Ressource.Length = 0 Then Return Nothing
            Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(Code_Ressource)
            If l_oRessource Is Nothing OrElse l_oRessource.RowState = DataRowState.Deleted Then Return Nothing
            Return l_oRessource
        End Function

        Private Function f_Unite_Oeuvre(ByVal p_oRessource As dsRessource.RESSOURCERow) As dsRessource.UNITE_OEUVRERow
            If p_oRessource Is Nothing OrElse p_oRessource.IsCOD_UNITE_OEUVRENull OrElse p_oRessource.COD_UNITE_OEUVRE.Trim.Length = 0 Then Return Nothing
            Dim l_oUnite As dsRessource.UNITE_OEUVRERow = _oPlanning.dsRessource.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(p_oRessource.COD_UNITE_OEUVRE)
            If l_oUnite IsNot Nothing Then Return l_oUnite
            ' Unité connue seulement de la table des unités d'oeuvre
            Dim l_oSource As dsUniteOeuvre.UNITE_OEUVRERow = _oPlanning.dsUniteOeuvre.UNITE_OEUVRE.FindByCOD_UNITE_OEUVRE(p_oRessource.COD_UNITE_OEUVRE)
            If l_oSource Is Nothing Then Return Nothing
            l_oUnite = _oPlanning.dsRessource.UNITE_OEUVRE.NewUNITE_OEUVRERow
            l_oUnite.COD_UNITE_OEUVRE = l_oSource.COD_UNITE_OEUVRE
            l_oUnite("LIB_UNITE_OEUVRE") = l_oSource("LIB_UNITE_OEUVRE")
            Return l_oUnite
        End Function

        Friend Function f_Ligne_Activite_Ressource(ByVal p_strActivite As String, ByVal p_strRessource As String) As dsActiviteRessource.ACTIVITE_RESSOURCERow
            If String.IsNullOrEmpty(p_strActivite) OrElse String.IsNullOrEmpty(p_strRessource) Then Return Nothing
            Dim l_oLigne As dsActiviteRessource.ACTIVITE_RESSOURCERow = _oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.FindByCOD_ACTIVITECOD_RESSOURCE(p_strActivite, p_strRessource)
            If l_oLigne Is Nothing OrElse l_oLigne.RowState = DataRowState.Deleted Then Return Nothing
            Return l_oLigne
        End Function

#End Region

#Region "Entités, éléments techniques, données paramétrables"

        Public Function Code_Entite(ByVal p_intNumEntite As Integer) As String
            Return get_Code_Entite(p_intNumEntite)
        End Function

        ''' <summary>
        ''' Code de l'entité n° p_intNumEntite (1 à 10) de la tâche.
        ''' </summary>
        Public Function get_Code_Entite(ByVal p_intNumEntite As Integer) As String
            If p_intNumEntite < 1 OrElse p_intNumEntite > 10 Then Return String.Empty
            Return Enregistrement.COD_ENTITE(p_intNumEntite)
        End Function

        ''' <summary>
        ''' La tâche prend la valeur p_strCode de l'entité n° p_intNumEntite ("" : aucune).
        ''' </summary>
        Public Sub ChangeEntite(ByVal p_intNumEntite As Integer, ByVal p_strCode As String)
            If p_intNumEntite < 1 OrElse p_intNumEntite > 10 Then Exit Sub
            If String.IsNullOrEmpty(p_strCode) Then
                Enregistrement.COD_ENTITE(p_intNumEntite) = Nothing
            Else
                Enregistrement.COD_ENTITE(p_intNumEntite) = p_strCode
            End If
        End Sub

        ''' <summary>
        ''' Code de l'élément technique n° p_intNumElement de la tâche.
        ''' </summary>
        Public ReadOnly Property Code_Element_Technique(ByVal p_intNumElement As Integer) As String
            Get
                If EstNouveau Then
                    Dim l_strCode As String = Nothing
                    If _dicElementsNouveaux.TryGetValue(p_intNumElement, l_strCode) Then Return l_strCode
                    Return String.Empty
                End If
                Return Enregistrement.COD_ELEMENT_TECHNIQUE(p_intNumElement)
            End Get
        End Property

        ''' <summary>
        ''' La tâche prend la valeur p_strCode de l'élément technique n° p_intNumElement ("" :
        ''' aucune) ; les durées non imposées qui en dépendent sont recalculées.
        ''' </summary>
        Public Sub set_Code_Element_Technique(ByVal p_intNumElement As Integer, ByVal p_strCode As String)
            p_strCode = If(p_strCode, String.Empty)
            If EstNouveau Then
                If p_strCode.Length = 0 Then
                    _dicElementsNouveaux.Remove(p_intNumElement)
                Else
                    _dicElementsNouveaux(p_intNumElement) = p_strCode
                End If
            Else
                f_Ecrire_Element_Technique(p_intNumElement, p_strCode)
            End If
            f_Recalculer_Durees_Automatiques()
            f_Actualiser_Durees()
        End Sub

        Private Sub f_Ecrire_Element_Technique(ByVal p_intNumElement As Integer, ByVal p_strCode As String)
            Dim l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow = _oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.FindByID_TACHENUM_ELEMENT_TECHNIQUE(Identifiant, p_intNumElement)
            If l_oElement IsNot Nothing AndAlso l_oElement.RowState = DataRowState.Deleted Then l_oElement = Nothing
            If p_strCode.Length = 0 Then
                If l_oElement Is Nothing Then Exit Sub
                f_Supprimer_Ligne(l_oElement, eTypeElementModification.ElementTechnique)
                _colRetoursElements.Add(Sub() If l_oElement.RowState = DataRowState.Deleted Then l_oElement.RejectChanges())
            ElseIf l_oElement Is Nothing Then
                l_oElement = _oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.InitNewRow(p_intNumElement, Identifiant)
                l_oElement.COD_ELEMENT_TECHNIQUE = p_strCode
                _oPlanning.dsTache.TACHE_ELEMENT_TECHNIQUE.AddTACHE_ELEMENT_TECHNIQUERow(l_oElement)
                f_Historiser(eTypeActionModification.Creation, eTypeElementModification.ElementTechnique, l_oElement)
                _colRetoursElements.Add(Sub() If l_oElement.RowState <> DataRowState.Deleted AndAlso l_oElement.RowState <> DataRowState.Detached Then l_oElement.Delete())
            ElseIf l_oElement.IsCOD_ELEMENT_TECHNIQUENull OrElse l_oElement.COD_ELEMENT_TECHNIQUE <> p_strCode Then
                f_Historiser(eTypeActionModification.Modification, eTypeElementModification.ElementTechnique, l_oElement)
                Dim l_oAncien As Object = l_oElement("COD_ELEMENT_TECHNIQUE")
                l_oElement.COD_ELEMENT_TECHNIQUE = p_strCode
                _colRetoursElements.Add(Sub() If l_oElement.RowState <> DataRowState.Deleted Then l_oElement("COD_ELEMENT_TECHNIQUE") = l_oAncien)
            End If
        End Sub

        ''' <summary>
        ''' Donnée de la zone paramétrable n° p_intNumZone (1 à 10) de la tâche.
        ''' </summary>
        Public Function get_Valeur_Parametrable(ByVal p_intNumZone As Integer) As String
            If p_intNumZone < 1 OrElse p_intNumZone > 10 Then Return String.Empty
            Return Enregistrement.DONNEE_PARAM(p_intNumZone)
        End Function

        Public Sub set_Valeur_Parametrable(ByVal p_intNumZone As Integer, ByVal p_strValeur As String)
            If p_intNumZone < 1 OrElse p_intNumZone > 10 Then Exit Sub
            Enregistrement.DONNEE_PARAM(p_intNumZone) = If(String.IsNullOrEmpty(p_strValeur), Nothing, p_strValeur)
        End Sub

#End Region

#Region "Dates"

        ''' <summary>
        ''' Début de la tâche (après sa transition) ; le changer recalcule la transition et la fin
        ''' dans le calendrier de la tâche.
        ''' </summary>
        Public Property Date_Debut_Tache() As Date
            Get
                If Enregistrement.IsDATE_DEBUT_TACHENull Then Return Date.MinValue
                Return Enregistrement.DATE_DEBUT_TACHE
            End Get
            Set(ByVal value As Date)
                _oPlanning.Chrono.Tache_Modifier_DateDebut(Enregistrement, value)
            End Set
        End Property

        Public ReadOnly Property Date_Debut_Transition() As Date
            Get
                If Enregistrement.IsDATE_DEBUT_TRANSITIONNull Then Return Date_Debut_Tache
                Return Enregistrement.DATE_DEBUT_TRANSITION
            End Get
        End Property

        ''' <summary>
        ''' Fin de la tâche ; la changer impose la durée de passage qui mène à cette fin (temps
        ''' travaillé du calendrier de la tâche après son réglage).
        ''' </summary>
        Public Property Date_Fin_Tache() As Date
            Get
                If Enregistrement.IsDATE_FIN_TACHENull Then Return Date_Debut_Tache
                Return Enregistrement.DATE_FIN_TACHE
            End Get
            Set(ByVal value As Date)
                If value <= Date_Debut_Tache Then Exit Property
                ' La fin actuelle, à la minute que montre sa boîte, ne change rien
                If value.Ticks \ TimeSpan.TicksPerMinute = Date_Fin_Tache.Ticks \ TimeSpan.TicksPerMinute Then Exit Property
                Enregistrement.FLAG_IMPOSE_DUREE_PASSAGE_PREVUE = True
                Enregistrement.DUREE_PASSAGE_PREVUE = Calcul_Duree(Date_Debut_Tache, value)
                f_Actualiser_Durees()
            End Set
        End Property

        ''' <summary>
        ''' Durée de passage (minutes de temps travaillé du calendrier de la tâche) d'une tâche
        ''' qui irait de p_dteDebut à p_dteFin, réglage déduit ; 0 si la fin n'est pas après le
        ''' début.
        ''' </summary>
        Public Function Calcul_Duree(ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As Integer
            If p_dteFin <= p_dteDebut Then Return 0
            Return Math.Max(0, f_Minutes_Travaillees(p_dteDebut, p_dteFin) - Duree_Reglage_Planifie)
        End Function

        ''' <summary>
        ''' Minutes travaillées dans le calendrier de la tâche entre deux dates.
        ''' </summary>
        Private Function f_Minutes_Travaillees(ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As Integer
            Return f_Minutes_Travaillees(_oPlanning, _oPlanning.Chrono.Code_Calendrier(Enregistrement), p_dteDebut, p_dteFin)
        End Function

        ''' <summary>
        ''' Minutes travaillées du calendrier p_strCalendrier entre deux dates.
        ''' </summary>
        Friend Shared Function f_Minutes_Travaillees(ByVal p_oPlanning As ClaAppPlanning, ByVal p_strCalendrier As String, ByVal p_dteDebut As Date, ByVal p_dteFin As Date) As Integer
            If p_dteFin <= p_dteDebut Then Return 0
            Dim l_dblMinutes As Double = (p_dteFin - p_dteDebut).TotalMinutes
            For Each l_tabPeriode() As Date In p_oPlanning.Chrono.f_Periodes_Non_Travaillees(p_strCalendrier, p_dteDebut, p_dteFin)
                Dim l_dteDebut As Date = If(l_tabPeriode(0) < p_dteDebut, p_dteDebut, l_tabPeriode(0))
                Dim l_dteFin As Date = If(l_tabPeriode(1) > p_dteFin, p_dteFin, l_tabPeriode(1))
                If l_dteFin > l_dteDebut Then l_dblMinutes -= (l_dteFin - l_dteDebut).TotalMinutes
            Next
            Return CInt(Math.Round(Math.Max(0, l_dblMinutes)))
        End Function

        ''' <summary>
        ''' Décale la tâche de p_oValeur heures, jours ou semaines (eTypeReport), ou la fait
        ''' commencer à la date p_oValeur (DATE_HEURE) ; ses contraintes saisies suivent du même
        ''' écart. AUCUN laisse la tâche en place.
        ''' </summary>
        Public Sub Reporter(ByVal p_eType As eTypeReport, ByVal p_oValeur As Object)
            Dim l_dteDebut As Date = Date_Debut_Tache
            Dim l_dteNouveau As Date = l_dteDebut
            Select Case p_eType
                Case eTypeReport.HEURE
                    l_dteNouveau = l_dteDebut.AddHours(CInt(p_oValeur))
                Case eTypeReport.JOUR
                    l_dteNouveau = l_dteDebut.AddDays(CInt(p_oValeur))
                Case eTypeReport.SEMAINE
                    l_dteNouveau = l_dteDebut.AddDays(7 * CInt(p_oValeur))
                Case eTypeReport.DATE_HEURE
                    l_dteNouveau = CDate(p_oValeur)
                Case Else
                    Exit Sub
            End Select
            Dim l_oEcart As TimeSpan = l_dteNouveau - l_dteDebut
            If l_oEcart = TimeSpan.Zero Then Exit Sub
            With Enregistrement
                If Not .IsDATE_DEBUT_PLUS_TOT_SAISIENull Then .DATE_DEBUT_PLUS_TOT_SAISIE = .DATE_DEBUT_PLUS_TOT_SAISIE.Add(l_oEcart)
                If Not .IsDATE_FIN_PLUS_TARD_SAISIENull Then .DATE_FIN_PLUS_TARD_SAISIE = .DATE_FIN_PLUS_TARD_SAISIE.Add(l_oEcart)
            End With
            Date_Debut_Tache = l_dteNouveau
        End Sub

        ''' <summary>
        ''' Transition et fin recalculées depuis le début actuel (calendrier, durées).
        ''' </summary>
        Friend Sub f_Recalculer_Dates()
            If Enregistrement.IsDATE_DEBUT_TACHENull Then Exit Sub
            _oPlanning.Chrono.Tache_Modifier_DateDebut(Enregistrement, Enregistrement.DATE_DEBUT_TACHE)
            f_Signaler(eTypeActualisation.DatesTache)
        End Sub

#End Region

    End Class

End Namespace
