' Task detail panel that shows one task's name, resource and resource group, start, end and
' duration, markers, notes, and the lock and 'to plan' flags, and writes user edits back to a
' claAppGestionTache. Localiser must run first because it stores the claBag used for texts,
' pickers and error messages. Charger then binds the planning and task objects and fills the
' controls, while Control_Agencer and Actualise_Affichage refresh them later. Verrouiller sets
' which fields are editable. The _blnActionEncours flag is raised while the code itself writes
' into controls, so the handlers that check it skip copying those values back to the task.
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports CalreVo.Controls
Imports DirectPlanning.WinLayer.My.Resources

Public Class ctlDetailTacheService : Implements IDetailTacheBase

    ''' <summary>
    ''' Set by Localiser; supplies localized texts, the pickers' constructor argument and the
    ''' message box texts, so Localiser has to run before Charger or any of those handlers.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Planning context, set by Charger; gives the registry labels, the entry mode, the current
    ''' user and the picker data sources.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' Task being edited, set by Charger; every handler below reads from or writes to it, so none
    ''' of them can run usefully before Charger.
    ''' </summary>
    Private _oClasseDetail As claAppGestionTache
    ''' <summary>
    ''' Re-entrancy guard: True while the control pushes task values into its own child controls.
    ''' The Validated, Validating and resource-code handlers exit early while it is set.
    ''' </summary>
    Private _blnActionEncours As Boolean


    ''' <summary>
    ''' Permet d'ajouter le control de façon dynamique sans passer par le designer
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méhode d'instanciation du controle
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByRef p_oBag As claBag, _
                   ByRef p_oPlanning As ClaAppPlanning)

        ' Chains to the parameterless constructor so the designer-built child controls exist
        ' before Raz_Controle runs.
        Me.New()

        Raz_Controle()

    End Sub

#Region "Méthodes privées"
    ''' <summary>
    ''' Action sur la checkBox 'Tâche à planifier'
    ''' </summary>
    ''' <remarks>
    ''' Validité de la clase 
    ''' chk_APlanifier cliqué
    ''' </remarks>
    Private Sub Action_A_Planifier()
        ' Copies the box state straight into the task record. There is no guard here, so
        ' programmatic assignments to chk_APlanifier also pass through this line.
        _oClasseDetail.Enregistrement.FLAG_TACHE_A_PLANIFIER = chk_APlanifier.Checked
    End Sub

    ''' <summary>
    ''' Action sur la checkBox 'Tâche verrouillée'
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Verrouiller()

        ' Offers the new state to the task; the next lines read back whatever value the task ended
        ' up holding.
        _oClasseDetail.Verrouiller = Me.chk_Verrouille.Checked


        ' Re-displays the task's actual lock state. If the task kept a different value than the
        ' one the user clicked, the box shows the task's value.
        _blnActionEncours = True
        chk_Verrouille.Checked = _oClasseDetail.Verrouiller
        _blnActionEncours = False

        ' Listeners receive the task's final lock state, not necessarily the value the user
        ' clicked.
        RaiseEvent Change_Verrou(Me, _oClasseDetail.Verrouiller)
    End Sub

    ''' <summary>
    ''' Changement de code ressource
    ''' </summary>
    ''' <param name="sender">objet appelant</param>
    ''' <param name="e">paramétres dz l'evenement</param>
    ''' <remarks>
    ''' Validité de la classe
    ''' ctl_Ressource cliqué 
    ''' </remarks>
    Private Sub ctl_Ressource_Changement_Code(ByRef sender As Object, _
                                               ByRef e As EventArgs) _
                                                Handles ctl_Ressource.Changement_Code

        ' When Control_Agencer or Actualise_Affichage are filling the picker, the flag makes this
        ' handler ignore the change instead of treating it as a user edit.
        If Not _blnActionEncours Then
            ' Hands the newly chosen code to the task. Control_Agencer then re-reads both the
            ' resource and the resource group from the task, so any group change made by the task
            ' is shown.
            _oClasseDetail.ChangeCodeRessource(ctl_Ressource.GetCode, True, DialogResult.No)
            Me.Control_Agencer()
        End If

    End Sub

    ''' <summary>
    ''' Evènement levé à la demande de création d'un picker
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="sender">objet appelant</param>
    ''' <param name="e">paramétres de l'evènement</param>
    Private Sub f_Nouveau_Picker(ByRef sender As Object, ByVal e As System.EventArgs) _
        Handles ctl_Ressource.NouveauCodeLibellePicker, ctl_GroupeRessource.NouveauCodeLibellePicker
        
        ' Both pickers get a fresh resource picker form built from the shared bag and planning.
        ' The cast fails if the sender is not a VSCodeLibellePicker.
        CType(sender, VSCodeLibellePicker).Picker = New frmPickerRessource(_oBag, _oPlanning)

    End Sub

    ''' <summary>
    ''' Activates and labels the markers that the planning configuration defines. Numbers 1 to 5 go
    ''' to the horizontal strip and 6 to 10 to the vertical strip.
    ''' </summary>
    Private Sub Formulaire_Initialise_Marqueur()
        Dim i As Integer
        Dim oMarq As dsConfigMarqueur0.CONFIG_MARQUEURRow

        ' Marker numbers run 1 to 10. A number missing from CONFIG_MARQUEUR, or one whose label is
        ' blank after trimming, leaves its slot untouched.
        For i = 1 To 10
            oMarq = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(i)
            If oMarq IsNot Nothing Then
                If oMarq.LABEL_MARQUEUR.Trim.Length > 0 Then
                    If i < 6 Then
                        Me.ctl_Marqueurs_H(i) = True
                        Me.ctl_Marqueurs_H.SetToolTipMarqueur(i, oMarq.LABEL_MARQUEUR)
                    Else
                        ' Vertical slots are numbered from 1, so marker i maps to slot i - 5; for
                        ' example, marker 8 is vertical slot 3.
                        Me.ctl_Marqueurs_V(i - 5) = True
                        Me.ctl_Marqueurs_V.SetToolTipMarqueur(i - 5, oMarq.LABEL_MARQUEUR)
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub Formulaire_Initialise_Controle_Filtres(ByRef p_oDetailTache As claAppGestionTache)

        Exit Sub

    End Sub
#End Region

#Region "Interface 'IDetailTacheBase1'"

#Region "Evènements"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Evènement levé lorsqu'il y a un changement d'état du flag ""
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Event Change_Planifier As IDetailTacheBase.Change_PlanifierEventHandler Implements IDetailTacheBase.Change_Planifier
    ''' <summary>
    ''' Raised by Action_Verrouiller with the task's resulting lock state.
    ''' </summary>
    Public Event Change_Verrou As IDetailTacheBase.Change_VerrouEventHandler Implements IDetailTacheBase.Change_Verrou
    Public Event Change_Code_Ressource As IDetailTacheBase.Change_Code_RessourceEventHandler Implements IDetailTacheBase.Change_Code_Ressource
    Public Event Change_Code_Activite As IDetailTacheBase.Change_Code_ActiviteEventHandler Implements IDetailTacheBase.Change_Code_Activite
    ''' <summary>
    ''' Carries a marker number from 1 to 10; the vertical strip's slot numbers are shifted by 5
    ''' before being raised.
    ''' </summary>
    Public Event ClickMarqueur As IDetailTacheBase.ClickMarqueurEventHandler Implements IDetailTacheBase.ClickMarqueur

#End Region

#Region "Méthodes publiques"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Chargement des données
    ''' </summary>
    ''' <param name="p_oPlanning"></param>
    ''' <param name="p_oDetail"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Charger(ByRef p_oPlanning As ClaAppPlanning, _
                            ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Charger

        ' Passed to GetBrushMarqueur for each marker, then used as that slot's inactive-visible
        ' flag.
        Dim blnMarqueur As Boolean = True
        Dim i As Integer
        Dim blnVisuOnly As Boolean

        ' No path assigns False, so the function returns True unless an exception escapes.
        Charger = True

        ' Binding happens before anything else, because the rest of the method and Verrouiller
        ' read these fields.
        Me._oPlanning = p_oPlanning
        Me._oClasseDetail = p_oDetail

        'Libellé du titre de la liste de sélection
        ctl_GroupeRessource.TitrePicker = _oBag.Local.GetText(ID_RES, "_#1338", "Liste de sélection des %1", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Table, eCleSysRegistre_Ressource.GrouperRessource)))
        ' The %1 in each title is filled with the registry name for resource groups or resources.
        ctl_Ressource.TitrePicker = _oBag.Local.GetText(ID_RES, "_#3238", "Liste de sélection des ressources '%1'", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Table, eCleSysRegistre_Ressource.DisplayName)))

        ctl_GroupeRessource.Label_Texte = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Table, eCleSysRegistre_Ressource.GrouperRessource))
        ctl_Ressource.Label_Texte = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Table, eCleSysRegistre_Ressource.DisplayName))

        ' Code and label are set only when the group is loaded; otherwise the picker is left as it
        ' is. The same rule applies to the resource below.
        If CType(p_oDetail.GroupeRessource, claAppGestionRoot).EstCharger Then
            ctl_GroupeRessource.SetCode( _
                p_oDetail.GroupeRessource.Enregistrement.COD_GROUPE_RESSOURCE)
            ctl_GroupeRessource.SetLibelle( _
                p_oDetail.GroupeRessource.Enregistrement.LIB_GROUPE_RESSOURCE)
        End If

        If CType(p_oDetail.Ressource, claAppGestionRoot).EstCharger Then
            ctl_Ressource.SetCode( _
                p_oDetail.Ressource.Enregistrement.COD_RESSOURCE)
            ctl_Ressource.SetLibelle( _
                p_oDetail.Ressource.Enregistrement.LIB_RESSOURCE)
        End If

        txt_NomTache.BoxText = p_oDetail.Enregistrement.LIB_TACHE

        ctl_GroupeRessource.Label_Texte = CStr(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Table, eCleSysRegistre_Ressource.GrouperRessource))
        ctl_Ressource.Label_Texte = CStr(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Table, eCleSysRegistre_Ressource.DisplayName))

        'Initialiser les marqueurs
        For i = 1 To 5
            ' Same 1-to-5 and 6-to-10 split as Formulaire_Initialise_Marqueur: marker 7 lands in
            ' vertical slot 2.
            Me.ctl_Marqueurs_H.MarqueurBrush(i) = p_oDetail.ColGestionMarqueurs.GetBrushMarqueur(i, blnMarqueur)
            Me.ctl_Marqueurs_H.MarqueurInactifVisible(i) = blnMarqueur
        Next
        For i = 6 To 10
            Me.ctl_Marqueurs_V.MarqueurBrush(i - 5) = p_oDetail.ColGestionMarqueurs.GetBrushMarqueur(i, blnMarqueur)
            Me.ctl_Marqueurs_V.MarqueurInactifVisible(i - 5) = blnMarqueur
        Next

        'Charger la checkBox
        chk_APlanifier.Checked = p_oDetail.Enregistrement.FLAG_TACHE_A_PLANIFIER

        'charger la date debut
        dte_Debut_Reglage.BoxDate = p_oDetail.Enregistrement.DATE_DEBUT_TACHE

        'Définir la source pour les pickers
        ctl_GroupeRessource.Source = _oPlanning.dsGroupeRessource
        ' The pickers' lists come from the planning's datasets, so they offer what the planning
        ' has loaded.
        ctl_Ressource.Source = _oPlanning.dsRessource

        ' Runs after the brushes are set, so activation and tooltips from the configuration apply
        ' to slots that already have their colours.
        Me.Formulaire_Initialise_Marqueur()
        Me.Formulaire_Initialise_Controle_Filtres(p_oDetail)


        'réception de l'état vérouillé 
        Me.chk_Verrouille.Checked = _oClasseDetail.Verrouiller
        'Verrouiller la  tache lorsque bloqué
        Verrouiller(chk_Verrouille.Checked)

        'Initialiser le paramètre ReadOnly de la checkBox 'Verrouillé'
        blnVisuOnly = _
            If(_oPlanning.ModeSaisie = eModeSaisie.Consultation, _oPlanning.Utilisateur_Courant.Test_Acces_Restreint, True)
        ' In Consultation mode the box is editable only when Test_Acces_Restreint is True. In any
        ' other mode blnVisuOnly is True, so both boxes are editable. For example, Consultation
        ' with Test_Acces_Restreint False gives ReadOnly True.
        chk_Verrouille.ReadOnly = Not blnVisuOnly
        txt_Note.ReadOnly = Not blnVisuOnly

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Rafraichissement de l'affichage
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub Control_Agencer() Implements IDetailTacheBase.Control_Agencer

        ' Raised for the whole refresh, so the SetCode calls and radio changes below are not taken
        ' as user edits by the guarded handlers.
        _blnActionEncours = True

        ' A strip is hidden when it has no markers; otherwise it is shown and repainted so that
        ' new brushes or activation appear.
        If Me.ctl_Marqueurs_H.NbMarqueurs > 0 Then
            Me.ctl_Marqueurs_H.Visible = True
            Me.ctl_Marqueurs_H.Refresh()
        Else
            Me.ctl_Marqueurs_H.Visible = False
        End If

        If Me.ctl_Marqueurs_V.NbMarqueurs > 0 Then
            Me.ctl_Marqueurs_V.Visible = True
            Me.ctl_Marqueurs_V.Refresh()
        Else
            Me.ctl_Marqueurs_V.Visible = False
        End If

        ' Re-reads the group and resource from the task. This matters after ChangeCodeRessource,
        ' when the task may have changed them.
        If CType(_oClasseDetail.GroupeRessource, claAppGestionRoot).EstCharger Then
            ctl_GroupeRessource.SetCode( _
                _oClasseDetail.GroupeRessource.Enregistrement.COD_GROUPE_RESSOURCE)
            ctl_GroupeRessource.SetLibelle( _
                _oClasseDetail.GroupeRessource.Enregistrement.LIB_GROUPE_RESSOURCE)
        End If

        If CType(_oClasseDetail.Ressource, claAppGestionRoot).EstCharger Then
            ctl_Ressource.SetCode( _
                _oClasseDetail.Ressource.Enregistrement.COD_RESSOURCE)
            ctl_Ressource.SetLibelle( _
                _oClasseDetail.Ressource.Enregistrement.LIB_RESSOURCE)
        End If

        'Radio bouton 
        If _oPlanning.Utilisateur_Courant.GetPreference( _
            eChapitreSysRegistreUtilisateur.EcranFenetre, _
            eSousChapitreSysRegistreUtilisateur.Formulaire, _
            eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.eModeSaisieDebutFin) = eModeTypeSaisieDebutFin.SaisieDuree Then
            ' The end/duration choice comes from the user's saved preference, with any value other
            ' than SaisieDuree meaning end entry. When a radio value changes, its CheckedChanged
            ' handler runs and saves the same preference again.
            Me.rdo_Saisie_Duree.Checked = True
            Me.rdo_Saisie_Fin.Checked = False
        Else
            Me.rdo_Saisie_Duree.Checked = False
            Me.rdo_Saisie_Fin.Checked = True
        End If

        ' Must come after the radios are set. The radio handlers make the duration or end box
        ' editable without looking at the lock or the mode, and Verrouiller reapplies those
        ' conditions.
        Me.Verrouiller(_oClasseDetail.Verrouiller)
        _blnActionEncours = False

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Méthode de localisations
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub Localiser(ByRef p_oBag As claBag) Implements IDetailTacheBase.Localiser

        ' Stored for later use by Charger, the pickers and the error messages, which is why this
        ' method is called before Charger.
        Me._oBag = p_oBag

        Me.txt_NomTache.LabelText = p_oBag.Local.GetText( _
            ID_RES, _
            "_#1329", _
            "Descriptif de la tâche ")

        Me.chk_APlanifier.LabelText = p_oBag.Local.GetText( _
            ID_RES, _
            "_#1331", _
            "Tâche à planifier")

        Me.dte_Debut_Reglage.LabelText = p_oBag.Local.GetText( _
            ID_RES, _
            "_#0644", _
            "Début")

        Me.tps_Passage.LabelText = p_oBag.Local.GetText( _
            ID_RES, _
            "_#0650", _
            "Durée")

        Me.dte_Fin_Tache.LabelText = p_oBag.Local.GetText( _
            ID_RES, _
            "_#0645", _
            "Fin")

        Me.ctl_Marqueurs_H.Label_Texte = p_oBag.Local.GetText( _
            ID_RES, _
            "_#1250", _
            "Marqueurs horizontaux")

        ctl_Marqueurs_V.Label_Texte = p_oBag.Local.GetText( _
            ID_RES, _
            "_#1251", _
            "Marqueurs verticaux")

        Me.txt_Note.LabelText = _oBag.Local.GetText(ID_RES, "_#1378", "Notes")
        Me.chk_Verrouille.LabelText = _
           _oBag.Local.GetText(ID_RES, "_#1332", "Tâche verrouillée")
        ' Passes the notes box to the main window's notepad localization routine through the main
        ' form's default instance.
        DirectPlanning.WinLayer.frmMain.DefInstance.WinMain.Localiser_NotePad(txt_Note)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Mise à blanc des controles
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub Raz_Controle() Implements IDetailTacheBase.Raz_Controle

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enregistrer les données
    ''' </summary>
    ''' <param name="p_oPlanning"></param>
    ''' <param name="p_oDetail"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Function Sauvegarder(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Sauvegarder

        Return False

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Verrouiller replace l'état du verrou pour la classe et met à jour l'affichage
    ''' </summary>
    ''' <param name="p_blnVerrou"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub Verrouiller(ByVal p_blnVerrou As Boolean) Implements IDetailTacheBase.Verrouiller
        ' Same rule as in Charger: in Consultation mode it equals Test_Acces_Restreint; otherwise
        ' it is True.
        Dim blnVisuOnly As Boolean

        blnVisuOnly = _
            If(_oPlanning.ModeSaisie = eModeSaisie.Consultation, _oPlanning.Utilisateur_Courant.Test_Acces_Restreint, True)

        ' Resource and start date are editable only when the task is unlocked and the mode is not
        ' Consultation. Locked, or Consultation, gives ReadOnly True.
        Me.ctl_Ressource.ReadOnly = IIf(p_blnVerrou = False And _oPlanning.ModeSaisie <> eModeSaisie.Consultation, False, True)
        Me.dte_Debut_Reglage.ReadOnly = IIf(p_blnVerrou = False And _oPlanning.ModeSaisie <> eModeSaisie.Consultation, False, True)
        ' The end date also needs end-entry mode. For example, unlocked in edit mode with the
        ' duration radio checked gives ReadOnly True.
        Me.dte_Fin_Tache.ReadOnly = IIf(p_blnVerrou = False And _oPlanning.ModeSaisie <> eModeSaisie.Consultation And rdo_Saisie_Fin.Checked = True, False, True)

        ' A user who passes Test_Acces_Restreint can always edit the name, even when locked.
        ' Otherwise the name is read-only only in Consultation mode.
        If _oPlanning.Utilisateur_Courant.Test_Acces_Restreint Then
            txt_NomTache.ReadOnly = False
        Else
            txt_NomTache.ReadOnly = _oPlanning.ModeSaisie = eModeSaisie.Consultation
        End If

        ' The group is never edited directly here; it is only displayed from the task.
        Me.ctl_GroupeRessource.ReadOnly = True

        chk_APlanifier.ReadOnly = Not blnVisuOnly

        chk_Verrouille.ReadOnly = Not blnVisuOnly


        ' Switching between end entry and duration entry is allowed only when unlocked and not in
        ' Consultation mode.
        Me.rdo_Saisie_Duree.Enabled = IIf(p_blnVerrou = False And _oPlanning.ModeSaisie <> eModeSaisie.Consultation, True, False)
        Me.rdo_Saisie_Fin.Enabled = IIf(p_blnVerrou = False And _oPlanning.ModeSaisie <> eModeSaisie.Consultation, True, False)

        ' Mirrors the end-date rule: the duration box is editable only in duration mode, unlocked
        ' and not in Consultation.
        Me.tps_Passage.ReadOnly = IIf(p_blnVerrou = False And _oPlanning.ModeSaisie <> eModeSaisie.Consultation And Me.rdo_Saisie_Duree.Checked = True, False, True)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Actualiser l'affichage selon le type rafraichissement à faire 
    ''' </summary>
    ''' <param name="eType"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub Actualise_Affichage(ByVal eType As eTypeActualisation) Implements IDetailTacheBase.Actualise_Affichage

        'Libellé
        If CInt(eType) And (eTypeActualisation.Libele_Tache Or _
                            eTypeActualisation.Ressource Or _
                            eTypeActualisation.GroupeRessource Or _
                            eTypeActualisation.APlanifier Or _
                            eTypeActualisation.Verrou) Then
            ' eType is a bit mask; any one of these five bits refreshes the name and both flags
            ' and re-runs Control_Agencer. Assigning the check boxes can run their CheckedChanged
            ' handlers, which write to the task and, for the lock, raise Change_Verrou.
            txt_NomTache.BoxText = _oClasseDetail.Libelle
            chk_APlanifier.Checked = _oClasseDetail.A_Planifier
            chk_Verrouille.Checked = _oClasseDetail.Verrouiller
            Me.Control_Agencer()
        End If

        ' Raised only now, because Control_Agencer above sets and clears the flag itself. From
        ' here on the writes into date, notes and duration boxes are not copied back.
        _blnActionEncours = True

        'Date
        If CInt(eType) And _
            (eTypeActualisation.Dates) Then
            ' Each section runs only when its bit is present. For example, Dates Or Notes
            ' refreshes these two dates and the notes, and nothing else below.
            Me.dte_Debut_Reglage.BoxDate = _oClasseDetail.Date_Debut_Tache
            dte_Fin_Tache.BoxDate = _oClasseDetail.Date_Fin_Tache
        End If

        'Notes
        If CInt(eType) And (eTypeActualisation.Notes) Then
            txt_Note.BoxRtf = _oClasseDetail.Notes
        End If

        'Marqueurs 
        If CInt(eType) And (eTypeActualisation.Marqueurs) Then
            f_Actualise_Marqueurs()
        End If

        If CInt(eType) And eTypeActualisation.Duree Then
            tps_Passage.Valeur = _oClasseDetail.Duree_Passage_Prevue
        End If


        _blnActionEncours = False

    End Sub

    ''' <summary>
    ''' Repaints all ten marker slots from the task's marker collection, using the same 1-to-5
    ''' horizontal and 6-to-10 vertical split as Charger.
    ''' </summary>
    Private Sub f_Actualise_Marqueurs()

        Dim i As Int16
        Dim blnMarqueur As Boolean = True

        For i = 1 To 5
            Me.ctl_Marqueurs_H.MarqueurBrush(i) = _oClasseDetail.ColGestionMarqueurs.GetBrushMarqueur(i, blnMarqueur)
            Me.ctl_Marqueurs_H.MarqueurInactifVisible(i) = blnMarqueur
        Next
        For i = 6 To 10
            Me.ctl_Marqueurs_V.MarqueurBrush(i - 5) = _oClasseDetail.ColGestionMarqueurs.GetBrushMarqueur(i, blnMarqueur)
            Me.ctl_Marqueurs_V.MarqueurInactifVisible(i - 5) = blnMarqueur
        Next
    End Sub

#End Region

#End Region

    Private Sub txt_Note_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Note.Validated
        If _blnActionEncours Then Exit Sub

    End Sub

    Private Sub tps_Passage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Passage.Validated
        If _blnActionEncours Then Exit Sub
        ' The flag covers the write to the task, in case that write triggers a refresh back into
        ' this control.
        _blnActionEncours = True
        ' The value is converted with CInt before it reaches the task's planned duration.
        Me._oClasseDetail.Duree_Passage_Prevue = CInt(Me.tps_Passage.Valeur)
        _blnActionEncours = False
    End Sub

    Private Sub rdo_Saisie_Fin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Saisie_Fin.CheckedChanged
        If Me.rdo_Saisie_Fin.Checked = True Then
            ' End-entry mode: the end date becomes the input and the duration box is locked. The
            ' choice is saved as a user preference, which Control_Agencer reads back.
            Me.tps_Passage.ReadOnly = True
            Me.dte_Fin_Tache.ReadOnly = False

            'Enregistrer pour l'utilisateur
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.EcranFenetre, _
              eSousChapitreSysRegistreUtilisateur.Formulaire, _
              eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.eModeSaisieDebutFin, _
              eModeTypeSaisieDebutFin.SaisieFin)
        End If
    End Sub

    Private Sub rdo_Saisie_Duree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Saisie_Duree.CheckedChanged
        If Me.rdo_Saisie_Duree.Checked = True Then
            ' Duration-entry mode: the duration box becomes the input and the end date is locked.
            Me.tps_Passage.ReadOnly = False
            Me.dte_Fin_Tache.ReadOnly = True

            'Enregistrer pour l'utilisateur
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.EcranFenetre, _
               eSousChapitreSysRegistreUtilisateur.Formulaire, _
               eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.eModeSaisieDebutFin, _
               eModeTypeSaisieDebutFin.SaisieDuree)
        End If
    End Sub

    Private Sub dte_Fin_Tache_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Fin_Tache.Validated
        Dim intDuree As Integer

        If _blnActionEncours Then Exit Sub

        _blnActionEncours = True
        ' In end-entry mode, the duration is recomputed from the start and end boxes. A result of
        ' 0 or less is rejected, and the end box goes back to the task's end date.
        If Me.rdo_Saisie_Fin.Checked Then
            intDuree = _
                Me._oClasseDetail.Calcul_Duree(dte_Debut_Reglage.BoxDate, dte_Fin_Tache.BoxDate)
            If intDuree > 0 Then
                Me._oClasseDetail.Duree_Passage_Prevue = intDuree
            Else
                Me.dte_Fin_Tache.BoxDate = Me._oClasseDetail.Date_Fin_Tache
            End If
        Else
            ' In duration-entry mode, end dates are not accepted from this box, so the display is
            ' reset to the task's value.
            dte_Fin_Tache.BoxDate = _oClasseDetail.Date_Fin_Tache
        End If
        _blnActionEncours = False
    End Sub

    Private Sub dte_Fin_Tache_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dte_Fin_Tache.Validating
        If _blnActionEncours Then Exit Sub

        'La date de fin saisie doit être supérieure à la date de début
        If Me.dte_Fin_Tache.BoxDate <= Me.dte_Debut_Reglage.BoxDate Then
            e.Cancel = True
            MessageBox.Show(_oBag.Local.GetText(ID_RES, "_#1379", "Vous ne pouvez pas définir une date de fin inférieure, ou égale à la date de début de la tâche"), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub dte_Debut_Reglage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Debut_Reglage.Validated
        If _blnActionEncours Then Exit Sub

        'controle haut
        If Me.dte_Debut_Reglage.BoxDate <= Me.dte_Debut_Reglage.MinDate Then
            MessageBox.Show(_oBag.Local.GetText(ID_RES, "_#1337", "La date saisie n'est pas valide"), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.dte_Debut_Reglage.BoxDate = _oClasseDetail.Date_Debut_Tache
        Else
            Me._oClasseDetail.Date_Debut_Tache = Me.dte_Debut_Reglage.BoxDate
        End If

    End Sub

    Private Sub ctl_Marqueurs_H_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Handles ctl_Marqueurs_H.ClickMarqueur
        ' Horizontal slot numbers already equal marker numbers 1 to 5, so the arguments are passed
        ' through unchanged.
        RaiseEvent ClickMarqueur(Me, e)
    End Sub


    Private Sub ctl_Marqueurs_V_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Handles ctl_Marqueurs_V.ClickMarqueur

        ' Vertical slot numbers are turned back into marker numbers: slot 2 becomes marker 7.
        RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache( _
            CShort(e.Num_Marqueur + 5)))
    End Sub

    Private Sub ctl_GroupeRessource_Affiche_Code(ByRef sender As Object, ByVal e As VSCodeLibellePicker.eventCodeLibelle) Handles ctl_GroupeRessource.Affiche_Code

        'afficher à la demande la fiche du groupe de ressource
        Dim frmGR As frmDetailGroupe_Ressource
        ' The form is built before the code is checked. It is shown modally in Consultation mode
        ' only for a non-blank code, and it is disposed in both cases.
        frmGR = New frmDetailGroupe_Ressource(_oBag, _oPlanning, Nothing, New claPaletteDP)
        If ctl_GroupeRessource.GetCode.Trim.Length > 0 Then
            frmGR.Formulaire_Configurer( _
                eModeSaisie.Consultation, _
                ctl_GroupeRessource.GetCode)
            frmGR.ShowDialog(Me.ParentForm)
        End If
        frmGR.Dispose()

    End Sub

    Private Sub ctl_Ressource_Affiche_Code(ByRef sender As Object, ByVal e As VSCodeLibellePicker.eventCodeLibelle) Handles ctl_Ressource.Affiche_Code

        'afficher à la demande la fiche de la ressource
        Dim frmRes As frmDetailRessource
        ' Same pattern as the group form: shown read-only for a non-blank code, then disposed in
        ' both cases.
        frmRes = New frmDetailRessource(_oBag, _oPlanning, Nothing, New claPaletteDP)
        If (ctl_Ressource.GetCode.Trim.Length > 0) Then
            frmRes.Formulaire_Configurer( _
                eModeSaisie.Consultation, _
                ctl_Ressource.GetCode)
            frmRes.ShowDialog(Me.ParentForm)
        End If
        frmRes.Dispose()
    End Sub

    Private Sub txt_NomTache_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NomTache.Validated
        ' No guard: the name is copied to the task every time the box loses validation focus.
        _oClasseDetail.Libelle = txt_NomTache.BoxText
    End Sub

    Private Sub pic_Verrou_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Verrou.Click
        ' Clicking the padlock picture toggles the lock box only when that box is editable. The
        ' toggle goes through chk_Verrouille_CheckedChanged, just like a click on the box.
        If chk_Verrouille.ReadOnly = False Then
            chk_Verrouille.Checked = Not chk_Verrouille.Checked
        End If
    End Sub

    Private Sub chk_Verrouille_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Verrouille.CheckedChanged
        Action_Verrouiller()
    End Sub

    Private Sub chk_APlanifier_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_APlanifier.CheckedChanged
        Action_A_Planifier()
    End Sub

    Private Sub tps_Passage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tps_Passage.Click
        ' Clicking the duration box while end entry is active switches to duration entry, which
        ' makes the box editable and saves the preference. This happens only when the radios are
        ' enabled, meaning unlocked and not Consultation.
        If Not rdo_Saisie_Duree.Checked AndAlso rdo_Saisie_Duree.Enabled Then
            rdo_Saisie_Duree.Checked = True
            tps_Passage.Focus()
        End If
    End Sub

    Private Sub dte_Fin_Tache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dte_Fin_Tache.Click
        ' The mirror case for the end date: clicking it switches to end entry when allowed, then
        ' focus goes to the now editable box.
        If Not Me.rdo_Saisie_Fin.Checked AndAlso Me.rdo_Saisie_Fin.Enabled Then
            Me.rdo_Saisie_Fin.Checked = True
            dte_Fin_Tache.Focus()
        End If
    End Sub
End Class
