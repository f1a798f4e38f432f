Imports DirectPlanning.AppLayer
Imports DirectPlanning.ClasseMetier
Imports CalreVo.Kernel

Partial Public Class frmDetailTache
    Inherits frmAdvDetailRoot

#Region " Déclaration des Objets et Variables "

    Private _dteFinDerniereTache As Date?
    Private _strCodeRessourceDerniereTache As String

    Private _Modif_Marqueur As Boolean = False
    Private _Modif_Marqueur_Alerte As Boolean = False

    Private _XScaleFactor As Single = 1.0F
    Private _YScaleFactor As Single = 1.0F

#End Region
#Region " Déclaration des Evènements "

#End Region
#Region " Déclaration des propriétés des controles "

#End Region
#Region " Initialisation de la classe "
    ''' <summary>
    ''' Builds the detail controls that match the planning type and applies the active view's group,
    ''' resource, horizon and to-be-planned restrictions. The loading itself is left to
    ''' Formulaire_Configurer.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As claAppPlanning)
        MyBase.New(p_oBag, p_oPlanning, Nothing)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Call SystemTools.SetScaleFactor(Me, _XScaleFactor, _YScaleFactor)

        _blnModificationRestreinte = False

        _oClassGestion = New claAppGestionTache(_oBag, _oPlanning)

        'Restriction de rôle
        If frmMain.DefInstance.AffichageActif.Type_Restriction = 1 Then
            ' Type_Restriction 1 fills the group list and 2 fills the resource list. Any other
            ' value leaves both lists untouched, so no group or resource limit is added.
            For Each OModeAfficGroupe As DirectPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow In frmMain.DefInstance.AffichageActif.GetSectionsVisible
                ClasseGestion.Restrictions.ListGroupes.Add(OModeAfficGroupe.COD_GROUPE_OU_RESSOURCE)
            Next
        ElseIf frmMain.DefInstance.AffichageActif.Type_Restriction = 2 Then
            For Each OModeAfficRessource As DirectPlanning.dsModeAffichageRessource.MODE_AFFICHAGE_RESSOURCERow In frmMain.DefInstance.AffichageActif.GetRessourcesVisible()
                ClasseGestion.Restrictions.ListRessources.Add(OModeAfficRessource.COD_GROUPE_OU_RESSOURCE)
            Next
        End If

        'Affichage exclusions des à planifier
        If frmMain.DefInstance.AffichageActif.Enregistrement.FLAG_ACTIVE_EXCLUSION_A_PLANIFIER Then
            ' The flag can only turn A_Planifier off; when it is not set, the value already in
            ' Restrictions is kept.
            ClasseGestion.Restrictions.A_Planifier = False
        End If

        'PRISE EN COMPTE DES PREFERENCES 
        'Horizon
        ClasseGestion.Restrictions.DateMinimum = frmMain.DefInstance.AffichageActif.DateDebutHorizon
        ClasseGestion.Restrictions.DateMaximum = frmMain.DefInstance.AffichageActif.DateFinHorizon

        _intSelectionCourante = -1

        ' Selon le type du planning
        ' => on crée le contrôle approprié :
        Select Case _oPlanning.Type_Planning
            Case eTypePlanning.Projet
                _ctlDetailTache = New ctlDetailTacheProjet(_oBag, _oPlanning)
                _ctlDetailQuantite = New ctlDetailTacheQuantiteProjet(_oBag, _oPlanning)
            Case eTypePlanning.Service
                _ctlDetailTache = New ctlDetailTacheService(_oBag, _oPlanning)
                _ctlDetailQuantite = Nothing
                Me.Height = CInt(580.0F * _YScaleFactor)

            Case Else
                _ctlDetailTache = New ctlDetailTacheIndustrie(_oBag, _oPlanning)
                _ctlDetailQuantite = New ctlDetailTacheQuantiteIndustrie(_oBag, _oPlanning)
        End Select
        CtlDetailTacheNavigation1.Bag = _oBag
        CtlDetailTacheNavigation1.Planning = _oPlanning
        ' On affecte les propriétés de base :
        Me.Controls.Add(_ctlDetailTache)
        ' Docked before scaling so the control takes the top of the form, then resized by the same
        ' factors applied to the form.
        CType(_ctlDetailTache, UserControl).Dock = DockStyle.Top
        ' Ajustement de la fenêtre selon l'échelle utilisée
        CType(_ctlDetailTache, UserControl).Scale(New SizeF(_XScaleFactor, _YScaleFactor))
        If _oPlanning.Type_Planning = eTypePlanning.Service Then
            ' After scaling, the service control is stretched to the exact form width.
            DirectCast(_ctlDetailTache, ctlDetailTacheService).Width = Me.Width
        End If

        ' Cas où est présent l'onglet Quantité (liste de liens/marqueurs/alertes)
        If Not _ctlDetailQuantite Is Nothing _
            AndAlso (_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Applicatif, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.GereQuantiteTache)) Then

            ' On affecte les propriétés de base :
            tab_Realise.Controls.Add(_ctlDetailQuantite)
            CType(_ctlDetailQuantite, UserControl).Dock = DockStyle.Fill
        End If

        ' AJouter les delegate pour gestion des événements
        AddHandler _ctlDetailTache.Change_Verrou, AddressOf Verrouillage_Tache
        AddHandler _ctlDetailTache.Change_Planifier, AddressOf Planification_Tache
        AddHandler _ctlDetailTache.Change_Code_Ressource, AddressOf Change_Code_Ressource
        AddHandler _ctlDetailTache.Change_Code_Activite, AddressOf Change_Code_Activite
        AddHandler _ctlDetailTache.ClickMarqueur, AddressOf evt_ClickMarqueur

        ' No previous task end or resource is known until a task has been handled by this form.
        _dteFinDerniereTache = Nothing
        _strCodeRessourceDerniereTache = Nothing

    End Sub

#End Region

#Region " Propriétés  "
    ''' <summary>
    ''' Casts the management object created in the constructor, which is always a
    ''' claAppGestionTache.
    ''' </summary>
    Public ReadOnly Property ClasseGestion() As claAppGestionTache
        Get
            Return CType(_oClassGestion, claAppGestionTache)
        End Get
    End Property
    Public ReadOnly Property Actualise_Affichage() As Boolean
        Get
            Return _blnActualiseAffichage
        End Get
    End Property
    Public ReadOnly Property Modification_Entite() As Boolean
        Get
            Return _blnModificationEntite
        End Get
    End Property
#End Region

#Region " Configuration de fenetre "

    ''' <summary>
    ''' Configuration de la fenetre. Elle peut etre appeller plusieur fois durant sont cycle de vie pour la reconfiguration.
    ''' </summary>
    ''' <param name="p_Mode">Mode de la confuguration Nouveau/Modif/Visu</param>
    ''' <returns>Vrai si la configuration c'est bien passé</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As DirectPlanning.eModeSaisie, Optional ByVal p_Code As Object = Nothing) As Boolean
        ' Restricted access overrides whatever mode the caller asks for: the form is forced into
        ' Visualisation before the base class configures it, and _blnModificationRestreinte
        ' records that read-only was imposed rather than requested.
        If _oPlanning.Acces_Restreint Then
            p_Mode = eModeSaisie.Visualisation
            _blnModificationRestreinte = True
        End If

        ' When the base configuration fails, nothing below runs and the controls keep their
        ' previous state.
        If Not MyBase.Formulaire_Configurer(p_Mode, p_Code) Then
            Return False
        End If

        ' The Next button is hidden on every configuration, whatever mode the base class leaves it
        ' in.
        Me.btn_Suivant.Visible = False


        ' Reset on every configuration, because the same form can be reconfigured for another task
        ' and must not carry over marker edits.
        Me._Modif_Marqueur = False
        Me._Modif_Marqueur_Alerte = False

        ' =================================================================================================================
        ' Initialisation des contrôles de la fenetre
        ' =================================================================================================================
        Formulaire_Initialise_Controles()

        ' =================================================================================================================
        ' Positionner le formulaire à ça bonne place
        ' =================================================================================================================
        Formulaire_Localiser()

        ' =================================================================================================================
        ' Initialisation des controls selon le type de planning (industrie/service/projet)
        ' =================================================================================================================
        Formulaire_Initialise_Entite()

        ' =================================================================================================================
        ' Initialisation et configuration des champs des marqueurs
        ' =================================================================================================================
        Formulaire_Initialise_Marqueur()

        ' =================================================================================================================
        ' Configurer le formulaire au bon etat
        ' =================================================================================================================
        Select Case p_Mode
            ' Creation always locks the task, Visualisation follows the lock stored in the
            ' management class, and Duplication neither loads by code nor changes the lock.
            Case eModeSaisie.Creation
                ' Chargement du controle de détail par rapport à un identifiant
                Formulaire_Saisie_Charger(p_Code)
                ' Verrouillage de la tache
                f_Verrouiller_Tache(True)

            Case eModeSaisie.Visualisation, eModeSaisie.Modification, eModeSaisie.eContraintes_Manuel_MFE
                ' Chargement du controle de détail par rapport à un identifiant
                Formulaire_Saisie_Charger(p_Code)
                ' Verrouillage de la tache
                f_Verrouiller_Tache(ClasseGestion.Verrouiller)

            Case eModeSaisie.Duplication
                ' Initialiser le formulaire 
                ' Initialiser la classe de gestion

                ' Puis initialiser les controls de détails
                Formulaire_Saisie_Initialiser()
        End Select

        ' =================================================================================================================
        ' Vérification du chargement de la classe de Gestion
        ' =================================================================================================================
        If Not ClasseGestion.EstCharger Then
            Return False
        End If

        ' The navigation control depends on the loaded task and its routing, so it is wired only
        ' after the load check has passed.
        ClasseGestion.Determine_Position_Gamme(True)
        CtlDetailTacheNavigation1.ClasseGestion = ClasseGestion
        CtlDetailTacheNavigation1.SetGamme(ClasseGestion.Gamme)
        CtlDetailTacheNavigation1.Activer_Controles_Gamme()
        CtlDetailTacheNavigation1.Activer_Controles_Ressource()
        ' Routing controls are shown for every planning type except Service.
        CtlDetailTacheNavigation1.Afficher_Controles_Gamme(_oPlanning.Type_Planning <> eTypePlanning.Service)
        Formulaire_Initialise_ElementTechnique(False)
        f_Positionne_Donnees_Formulaire_Elements_Technique()

        ' =================================================================================================================
        ' Recupere le dernier onglet consulter par l'utilisateur
        ' =================================================================================================================
        ctl_Onglets.SelectedTab = tab_Informations
        ' The saved preference is compared with each tab's Tag and the first match wins. If task
        ' quantities are not managed, a preference pointing at the tab tagged 1 is ignored and the
        ' Informations tab selected just above stays active.
        For Each pOnglet As CalreVo.Controls.VSCustomTabPage In ctl_Onglets.TabPages
            If pOnglet.Tag = _oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Applicatif, eSousChapitreSysRegistreUtilisateur.User_Def, eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.Onglet_Visible) Then
                If (_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Applicatif, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.GereQuantiteTache) = False) _
                    AndAlso (pOnglet.Tag = 1) Then
                Else
                    ctl_Onglets.SelectedTab = pOnglet
                End If
                Exit For
            End If
        Next

        ' =================================================================================================================
        ' Actualisation de l'affichage
        ' =================================================================================================================
        Formulaire_Actualise_Affichage(eTypeActualisation.All)

        ' Pending window messages are processed before returning, so handlers queued during
        ' configuration can run at this point.
        System.Windows.Forms.Application.DoEvents()
        Return True
    End Function


    ''' <summary>
    ''' Actualisation de la tache sélectionnée lors de la modification de tache par l'utilisateur. (double click)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Formulaire_Actualiser()
        ' While the display is refreshed, _FormulaireCharge reads False. It is set back to True
        ' only if it was True on entry, so a form that was not yet marked loaded stays unmarked.
        Dim bln_Forcer As Boolean = False
        If _FormulaireCharge Then
            _FormulaireCharge = False
            bln_Forcer = True
        End If

        ' The full display is refreshed first, then the task data is placed back into the
        ' controls.
        Formulaire_Actualise_Affichage(eTypeActualisation.All)
        f_Positionne_Donnees_Formulaire()

        If bln_Forcer Then
            _FormulaireCharge = True
        End If
    End Sub
#End Region

End Class
