''' <summary>
''' A modal dialog that splits one planning task into two sub-tasks: the loaded task becomes
''' sub-task 1 and a copy made by Subdiviser becomes sub-task 2. Formulaire_Configurer must run
''' before the dialog is shown. It loads both task managers, records them in the planning history,
''' then lays out and fills the form. The slider, the two planned-quantity fields and the two
''' passage controls all feed f_Recalcul_Repartition, which shares the original planned quantity and
''' passage duration between the managers by a percentage. _blnActionEncours keeps these handlers
''' from re-entering each other, and _blnBlockMessage makes manager prompts answer No silently. OK
''' runs Formulaire_Valider and then Formulaire_Enregistrer, which saves both tasks and rewires
''' links for a series or parallel split; any other close rolls both managers back.
''' </summary>
Public Class frmDialogSubdiviserTache

    ''' <summary>
    ''' Shared context; its Local.GetText supplies every localised caption and message, with the
    ''' French text as the fallback.
    ''' </summary>
    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Manager of the task being split, which becomes sub-task 1. It is declared WithEvents so that
    ''' its Message and Message_Court prompts are answered by this form.
    ''' </summary>
    Private WithEvents _oClasseGestion As claAppGestionTache
    ''' <summary>
    ''' Manager of sub-task 2, created by Subdiviser in Formulaire_Configurer; it stays Nothing if
    ''' the task cannot be loaded or is already finished.
    ''' </summary>
    Private WithEvents _oClasseGestionFinale As claAppGestionTache
    ''' <summary>
    ''' Re-entrancy guard shared by the slider, the radio buttons and the quantity Validated
    ''' handlers. It is also raised around the programmatic slider update so that ValueChanged
    ''' returns at once.
    ''' </summary>
    Private _blnActionEncours As Boolean

    ''' <summary>
    ''' While True, the four manager message handlers return No without showing a box, so
    ''' recalculations never stop on a prompt.
    ''' </summary>
    Private _blnBlockMessage As Boolean
    ''' <summary>
    ''' Set by the passage-change handlers once the user edits a sub-task's passage directly;
    ''' afterwards f_Recalcul_Repartition leaves that manager's planned duration alone. Nothing in
    ''' this class sets either flag back to False.
    ''' </summary>
    Private _blnBlockChangementInitiale As Boolean
    Private _blnBlockChangementFinale As Boolean
    ''' <summary>
    ''' Explanation for the caller when Formulaire_Configurer returns False; it stays empty when the
    ''' task cannot be loaded at all.
    ''' </summary>
    Private _strMessage As String

    ''' <summary>
    ''' Keys of the outgoing links removed in a series split, filled by Formulaire_Enregistrer and
    ''' read through Lien_Supprimer.
    ''' </summary>
    Private _idLienSupprimer As List(Of String)
    ''' <summary>
    ''' The managers are not created here. Formulaire_Configurer must be called before the form is
    ''' shown, because the close and cancel handlers call both managers.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning
        _blnActionEncours = False
        _strMessage = String.Empty
        _idLienSupprimer = New List(Of String)
        ' Localisation reads _oBag and _oPlanning, so it has to come after both are stored.
        Me.Formulaire_Localiser()
    End Sub
    Public ReadOnly Property ClasseFinale() As claAppGestionTache
        Get
            Return _oClasseGestionFinale
        End Get
    End Property
    Public ReadOnly Property Message() As String
        Get
            Return _strMessage
        End Get
    End Property
    Public ReadOnly Property ClasseInitiale() As claAppGestionTache
        Get
            Return _oClasseGestion
        End Get
    End Property
    ''' <summary>
    ''' Each entry has the form "source-destination", built from the link's source and destination
    ''' identifiers.
    ''' </summary>
    Public ReadOnly Property Lien_Supprimer() As List(Of String)
        Get
            Return _idLienSupprimer
        End Get
    End Property
    ''' <summary>
    ''' Any close without DialogResult.OK rolls back and unloads both managers. This includes the
    ''' close box, the Escape key and the No answer in Formulaire_Valider, so unsaved edits are not
    ''' kept in memory.
    ''' </summary>
    Private Sub frmDialogSubdiviserTache_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            _oClasseGestion.Annuler()
            _oClasseGestion.Decharger()

            _oClasseGestionFinale.Annuler()
            _oClasseGestionFinale.Decharger()

        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the task loads, is not finished and the split copy is created. On a
    ''' finished task or a failed split it returns False with Message set; on a load failure it
    ''' returns False and Message stays empty.
    ''' </summary>
    Public Function Formulaire_Configurer(ByRef p_Identifiant As String) As Boolean
        Dim oHistorique As claAppHistorique
        Dim strError As String = String.Empty

        _oClasseGestion = New claAppGestionTache(_oBag, _oPlanning)
        If _oClasseGestion.Charger(p_Identifiant) Then
            oHistorique = New claAppHistorique
            ' An Action entry for the loaded task is added to the planning history before any
            ' value is split.
            oHistorique.Initialiser(eTypeActionModification.Action, eTypeElementModification.Tache, _oClasseGestion.Enregistrement)
            _oPlanning.Historique.Ajouter_Element(oHistorique)

            ' Progress at or above 100 means nothing is left to split. The message is set after
            ' Close so the caller can still read it through Message.
            If _oClasseGestion Is Nothing OrElse Not _oClasseGestion.EstCharger OrElse _oClasseGestion.Etat_Avancement >= 100 Then
                'rien a subdiviser: la tache est terminée
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
                _strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2023", "La tâche est terminée")
                Return False
            End If

            _oClasseGestionFinale = New claAppGestionTache(_oBag, _oPlanning)
            ' Subdiviser fills strError. On success a non-empty value is not an error: it is
            ' stored in the original task's Identifiant_ERP.
            If _oClasseGestionFinale.Subdiviser(_oClasseGestion.Identifiant, strError) Then
                '01/02/2012
                If strError <> String.Empty Then
                    _oClasseGestion.Identifiant_ERP = strError
                End If

                ' A Creation entry for sub-task 2 goes into the history, so the new task is paired
                ' with the Action entry of the original.
                oHistorique = New claAppHistorique
                oHistorique.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Tache, _oClasseGestionFinale.Enregistrement)
                _oPlanning.Historique.Ajouter_Element(oHistorique)
                ' Formulaire_Agencer binds the three task controls. It must come before
                ' Formulaire_Charger, whose repartition reads the original control's planned
                ' passage duration.
                Me.Formulaire_Agencer()
                Me.Formulaire_Charger()
                Return True
            Else
                ' The manager's last message is appended so the caller sees why the split failed.
                _strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2024", "Erreur lors de la subdivision : " & _oClasseGestionFinale.Dernier_Message)
                Return False
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Sets the colours and locks the original task control. It binds the original and sub-task 1
    ''' controls to the same manager and the sub-task 2 control to the final manager. Quantity
    ''' fields are shown only for unit-of-work modes in production planning.
    ''' </summary>
    Private Sub Formulaire_Agencer()
        Me.ctl_Tache_Originale.BackColor = Color.FromArgb(&HFFADD8E6)
        Me.ctl_Tache_Initiale.BackColor = Color.FromArgb(&HFFADD8E6)
        Me.ctl_Tache_Finale.BackColor = Color.FromArgb(&HFFADD8E6)

        Me.ctl_Tache_Originale.ReadOnly = True

        ' The registry flag switches the refresh button on the original and sub-task 1 controls
        ' only; the sub-task 2 control keeps its default.
        If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.DesactiverActualisationTacheDansDialogFormulaire)) Then
            Me.ctl_Tache_Originale.Affiche_Actualiser = False
            Me.ctl_Tache_Initiale.Affiche_Actualiser = False
        Else
            Me.ctl_Tache_Originale.Affiche_Actualiser = True
            Me.ctl_Tache_Initiale.Affiche_Actualiser = True
        End If

        Me.ctl_Tache_Originale.Controle_Configurer(_oClasseGestion, _oBag, _oPlanning)
        Me.ctl_Tache_Initiale.Controle_Configurer(_oClasseGestion, _oBag, _oPlanning)
        Me.ctl_Tache_Finale.Controle_Configurer(_oClasseGestionFinale, _oBag, _oPlanning)

        ' Passage_Unique leaves visibility as designed. Passages_Multiple hides the four quantity
        ' fields, and the three unit-of-work modes show them.
        Select Case _oClasseGestion.Mode
            'OK
            'PASSAGE
            Case eTachePassageMode.Passage_Unique
            Case eTachePassageMode.Passages_Multiple
                Me.qte_Prevu_Originale.Visible = False
                Me.qte_Realiser_Originale.Visible = False
                Me.qte_Prevue_Initiale.Visible = False
                Me.qte_Prevue_Finale.Visible = False
                'UO
                'QUANTITE
            Case eTachePassageMode.Unite_Oeuvre, eTachePassageMode.Unite_Oeuvre_Quantite_Variable, eTachePassageMode.Unite_Oeuvre_Set
                Me.qte_Prevu_Originale.Visible = True
                Me.qte_Realiser_Originale.Visible = True
                Me.qte_Prevue_Initiale.Visible = True
                Me.qte_Prevue_Finale.Visible = True
        End Select
        ' Outside production planning the quantity fields are hidden whatever the passage mode,
        ' overriding the Select above.
        If _oPlanning.Type_Planning <> eTypePlanning.Production Then
            Me.qte_Prevu_Originale.Visible = False
            Me.qte_Realiser_Originale.Visible = False
            Me.qte_Prevue_Initiale.Visible = False
            Me.qte_Prevue_Finale.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the read-only original section and the resource picker, then applies an even split
    ''' with prompts blocked. If more has already been realised than sub-task 1 would get, sub-task
    ''' 1 is raised to the realised quantity. Example: 100 planned and 70 realised gives 50/50
    ''' first, then 70/30. The rate is Fix(30/100*100) = 30, and durations are re-split at 30% while
    ''' the quantities are kept.
    ''' </summary>
    Private Sub Formulaire_Charger()
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2025", "Subdivision de la tâche %1", _oClasseGestion.Identifiant)
        Me.txt_Ressource_Originale.SetCode(_oClasseGestion.Code_Ressource)
        Me.txt_Ressource_Originale.SetLibelle(_oClasseGestion.Ressource.Enregistrement.LIB_RESSOURCE)
        ' The operation fields are filled only when the task has an activity code; otherwise they
        ' stay blank.
        If _oClasseGestion.Code_Activite.Trim.Length > 0 Then
            Me.txt_Operation_Originale.SetCode(_oClasseGestion.Code_Activite)
            Me.txt_Operation_Originale.SetLibelle(_oClasseGestion.Activite.Enregistrement.LIB_ACTIVITE)
        End If
        Me.txt_Description_Originale.BoxText = _oClasseGestion.Libelle
        Me.qte_Prevu_Originale.LabelUnite = _oClasseGestion.Libelle_Unite_Oeuvre
        Me.qte_Realiser_Originale.LabelUnite = _oClasseGestion.Libelle_Unite_Oeuvre
        Me.qte_Prevu_Originale.Valeur = _oClasseGestion.Quantite_Prevue
        Me.qte_Realiser_Originale.Valeur = _oClasseGestion.Quantite_Realisee

        ' The picker lists the planning's resources and starts on the original task's resource,
        ' which is also sub-task 2's resource after Subdiviser.
        Me.ctl_Ressource.Source = _oPlanning.dsRessource
        Me.ctl_Ressource.SetCode(_oClasseGestion.Ressource.Enregistrement.COD_RESSOURCE)
        Me.ctl_Ressource.SetLibelle(_oClasseGestion.Ressource.Enregistrement.LIB_RESSOURCE)

        'on initialise l'avancement et les durees a zero, mais
        'uniquement pour la valeur AFFICHEE
        _oClasseGestionFinale.Etat_Avancement = 0
        _oClasseGestionFinale.Duree_Passage_Realise = 0
        _oClasseGestionFinale.Duree_Arrets_Realise = 0

        'nouveau calcul

        _blnBlockMessage = True

        ' The first split is 50%. The value passes through f_Controle_Repartition, so it stays
        ' within 0 to 99.
        f_Recalcul_Repartition(50)

        If _oClasseGestion.Quantite_Realisee > 0 Then
            If _oClasseGestion.Quantite_Realisee > qte_Prevue_Initiale.Valeur Then
                'Si quantite initiale déjà réalisée et supérieure à  qte prévue initiale
                qte_Prevue_Initiale.Valeur = _oClasseGestion.Quantite_Realisee
                ' The remainder goes to sub-task 2. The rate is then taken from that remainder, so
                ' the slider matches the quantities rather than the default 50.
                qte_Prevue_Finale.Valeur = Me.qte_Prevu_Originale.Valeur - CInt(qte_Prevue_Initiale.BoxText)
                Dim iTxRepartitionCalculer As Integer = CInt(Fix((qte_Prevue_Finale.Valeur / qte_Prevu_Originale.Valeur) * 100))
                'Appel a f_Recalcul_Repartition pour mettre a jour les % et ajuster les durees
                Me.f_Recalcul_Repartition(iTxRepartitionCalculer, False, True)
                qte_Prevue_Initiale.Validate()
            End If
        End If

        ' With no planned quantity there is nothing to share, so the two split quantity fields are
        ' hidden.
        If _oClasseGestion.Quantite_Prevue = 0 Then
            Me.qte_Prevue_Initiale.Visible = False
            Me.qte_Prevue_Finale.Visible = False
        End If


        ' Prompts are allowed again only after every start-up recalculation is done.
        _blnBlockMessage = False
    End Sub
    ''' <summary>
    ''' In production planning the captions use machine and operation wording. Elsewhere the
    ''' resource wording is the registry value Mode_Affiche, inserted as %1, and the operation field
    ''' is hidden.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        Me.lbl_Titre_Tache_Originale.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2026", "Tâche initiale avant subdivision")
        lbl_Titre_Tache_Initiale.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2027", "Subdivision 1")
        lbl_Titre_Tache_Finale.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2028", "Subdivision 2")
        lbl_Subdiviser.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2029", "Subdiviser cette tâche en deux avec :")
        lbl_Repartition.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2030", "Sélecteur de répartition entre les deux subdivisions")
        qte_Prevue_Initiale.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1343", "Quantité prévue")
        qte_Prevue_Finale.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1343", "Quantité prévue")

        'Location des rdo_Machine
        If _oPlanning.Type_Planning = eTypePlanning.Production Then
            rdo_Machine_Differente.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2031", "les deux tâches en parallèle sur deux machines différentes.")
            rdo_Machine_Identique.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2032", "les deux tâches liées en série sur la même machine.")
            ctl_Ressource.Label_Texte = _oBag.Local.GetText(My.Resources.ID_RES, "_#2033", "Machine de la subdivision 2")
        Else
            ' The same registry value is read for each caption and passed as the %1 argument of
            ' the localised text.
            rdo_Machine_Differente.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2034", "les deux tâches en parallèle sur deux '%1' différent(e)s.", CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Mode_Affiche), String))
            rdo_Machine_Identique.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2035", "les deux tâches liées en série sur le(la) même '%1'.", CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Mode_Affiche), String))
            ctl_Ressource.Label_Texte = _oBag.Local.GetText(My.Resources.ID_RES, "_#2036", "'%1' de la subdivision 2", CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Mode_Affiche), String))
        End If

        If _oPlanning.Type_Planning = eTypePlanning.Production Then
            txt_Ressource_Originale.Label_Texte = _oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine")
        Else
            txt_Ressource_Originale.Label_Texte = CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Mode_Affiche), String)
        End If


        If _oPlanning.Type_Planning = eTypePlanning.Production Then
            txt_Operation_Originale.Label_Texte = _oBag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération")
        Else
            txt_Operation_Originale.Visible = False
        End If

        txt_Description_Originale.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2037", "Description")
        qte_Prevu_Originale.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1343", "Quantité prévue")
        qte_Realiser_Originale.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1351", "Quantité réalisée")
        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK")
        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
    End Sub
    ''' <summary>
    ''' Sets sub-task 2's start date, then checks the split against what has already been realised.
    ''' Any warning leads to a Yes/No/Cancel question. Yes returns True without calling either
    ''' manager's Valider; No cancels and closes the dialog; Cancel returns False and leaves it
    ''' open. Without warnings, both managers must pass Valider, checked in the order sub-task 1
    ''' then sub-task 2.
    ''' </summary>
    Private Function Formulaire_Valider() As Boolean
        Dim msgErr As String
        Dim bMessageConfirm As Boolean
        Dim bNextConfirmation As Boolean = False
        bMessageConfirm = False
        msgErr = String.Empty

        'en cas de subdivision avec machine identique, 
        'la 2eme tache doit commencer apres la 1ere
        If Me.rdo_Machine_Identique.Checked Then
            ' In a series split, sub-task 2 starts where sub-task 1 ends; in a parallel split both
            ' start together.
            _oClasseGestionFinale.Date_Debut_Tache = _oClasseGestion.Date_Fin_Tache
        Else
            _oClasseGestionFinale.Date_Debut_Tache = _oClasseGestion.Date_Debut_Tache
        End If

        'Validation de la valeur prévu par rapport au réalisé 
        'la quantité prévu doit être supérieur au réalisé
        If Me.qte_Realiser_Originale.Valeur > 0 AndAlso Me.qte_Prevue_Initiale.Valeur < Me.qte_Realiser_Originale.Valeur Then
            msgErr &= _oBag.Local.GetText(My.Resources.ID_RES, "_#2038", "Attention, la quantité sur la subdivision 1 (%1) ne devait pas être pas être inférieure à la quantité déjà réalisée (%2).", qte_Prevue_Initiale.Valeur, qte_Realiser_Originale.Valeur)
            msgErr &= Environment.NewLine
            bMessageConfirm = True
        End If

        ' Compares sub-task 1's already-split planned passage with its realised passage; both are
        ' treated as minutes and formatted through TimeSpan.FromMinutes. Example: 120 planned
        ' after the split and 150 realised triggers the warning.
        If _oClasseGestion.Duree_Passage_Prevue > 0 AndAlso _oClasseGestion.Duree_Passage_Realise > _oClasseGestion.Duree_Passage_Prevue Then
            msgErr &= _oBag.Local.GetText(My.Resources.ID_RES, "_#2039", "Attention, la durée de passage de la subdivision 1 (%1 h) ne devrait pas être inférieure à la durée de passage réalisée hors arrêts déjà saisie (%2 h).", CalreVo.Kernel.DateTimeTools.TimeSpanToString(System.TimeSpan.FromMinutes(_oClasseGestion.Duree_Passage_Prevue)), CalreVo.Kernel.DateTimeTools.TimeSpanToString(System.TimeSpan.FromMinutes(_oClasseGestion.Duree_Passage_Realise)))
            msgErr &= Environment.NewLine
            bMessageConfirm = True
        End If

        If bMessageConfirm Then
            msgErr &= _oBag.Local.GetText(My.Resources.ID_RES, "_#2040", "Etes-vous bien sûr de vouloir réaliser cette subdivision ?")
            Select Case MessageBox.Show(msgErr, "DirectPlanning 2", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                Case Windows.Forms.DialogResult.Yes
                    bNextConfirmation = True
                Case Windows.Forms.DialogResult.No
                    ' No abandons the whole split: both managers are rolled back and the dialog
                    ' closes with Cancel.
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Me.Formulaire_Annulation()
                    Me.Close()
                    bNextConfirmation = False
                Case Windows.Forms.DialogResult.Cancel
                    bNextConfirmation = False
            End Select
        Else
            If _oClasseGestion.Valider Then
                If _oClasseGestionFinale.Valider Then
                    Return True
                Else
                    ' The box title names the sub-task whose validation failed, so the user knows
                    ' which half to correct.
                    MessageBox.Show(_oClasseGestionFinale.Dernier_Message, _oBag.Local.GetText(My.Resources.ID_RES, "_#2028", "Subdivision 2"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

            Else
                MessageBox.Show(_oClasseGestion.Dernier_Message, _oBag.Local.GetText(My.Resources.ID_RES, "_#2027", "Subdivision 1"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If
        Return bNextConfirmation

    End Function
    ''' <summary>
    ''' Public so a caller can abandon the split. The Nothing checks let it run even when
    ''' configuration stopped before sub-task 2's manager was created.
    ''' </summary>
    Public Sub Formulaire_Annulation()
        If _oClasseGestion IsNot Nothing Then
            _oClasseGestion.Annuler()
            _oClasseGestion.Decharger()
        End If

        If _oClasseGestionFinale IsNot Nothing Then
            _oClasseGestionFinale.Annuler()
            _oClasseGestionFinale.Decharger()
        End If
    End Sub
    ''' <summary>
    ''' Has no False path, and btn_OK_Click only checks it for True. Both tasks are saved before any
    ''' link to sub-task 2 is built, and saved again after the constraint dates are recalculated.
    ''' </summary>
    Private Function Formulaire_Enregistrer()

        _oClasseGestion.Enregistrer()
        _oClasseGestionFinale.Enregistrer()

        'recuperer les liens entrant et sortant de la tache initiale, 
        'avant de la dupliquer, et de lui supprimer les liens pour la
        'tache finale
        Dim oLienDuree As New claAppGestionLien(_oBag, _oPlanning)
        Dim oLien As claAppGestionLien

        Dim oHistorique As claAppHistorique
        ' Series split: every outgoing link of the original moves to sub-task 2, keeping its
        ' destination, type and duration, and a FIN_DEBUT link chains the original to sub-task 2.
        ' Each move is recorded as a deletion plus a creation, both in the history and in
        ' ColModifLiens.
        If rdo_Machine_Identique.Checked Then

            ' Unloaded links are skipped but still unloaded at the end of each pass. Worked
            ' example: A→T→B becomes A→T→T2→B, with T→B removed, T2→B created and T→T2 added.
            For Each oLien In _oClasseGestion.LiensSortants(False)
                If oLien.EstCharger Then
                    oHistorique = New claAppHistorique
                    oHistorique.Initialiser(eTypeActionModification.Suppression, eTypeElementModification.Lien, oLien.Enregistrement)
                    _oPlanning.Historique.Ajouter_Element(oHistorique)

                    '23/08/2010 suppression sur la bd
                    '22/12/2010
                    Dim col As New claModifLien(oLien.Enregistrement.ID_TACHE_SOURCE, oLien.Enregistrement.ID_TACHE_DESTINATION, oLien.Enregistrement.TYPE_LIEN, eTypeActionModification.Suppression)
                    _oPlanning.ColModifLiens.Add(col)

                    ' Destination, type and duration are copied into locals before Supprimer,
                    ' because the link is deleted and saved before its replacement is built from
                    ' them.
                    Dim idTacheDestination As Integer = oLien.Enregistrement.ID_TACHE_DESTINATION
                    Dim typeLien As Integer = oLien.Enregistrement.TYPE_LIEN
                    Dim duree As Integer = oLien.Enregistrement.DUREE_LIEN

                    ' The key is taken before deletion so the caller can drop the removed link by
                    ' its endpoints.
                    _idLienSupprimer.Add(oLien.Identifiant_Source & "-" & oLien.Identifiant_Destination)

                    '09/03/2012 DP-51 et DP-52
                    oLien.Supprimer()
                    ' The deletion is written only if the link validates; it is recorded in the
                    ' history and ColModifLiens either way.
                    If oLien.Valider Then oLien.Enregistrer()

                    Dim oLienLie As New claAppGestionLien(_oBag, _oPlanning)
                    ' If Ajouter fails, no creation is recorded, while the deletion above still
                    ' stands.
                    If oLienLie.Ajouter(_oClasseGestionFinale.Identifiant, idTacheDestination, typeLien) Then
                        oLienLie.Enregistrement.DUREE_LIEN = duree
                        If oLienLie.Valider Then oLienLie.Enregistrer()

                        oHistorique = New claAppHistorique
                        oHistorique.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Lien, oLienLie.Enregistrement)
                        _oPlanning.Historique.Ajouter_Element(oHistorique)

                        '25/08/2010 suppression sur la bd
                        '22/12/2010
                        col = New claModifLien(oLienLie.Enregistrement.ID_TACHE_SOURCE, oLienLie.Enregistrement.ID_TACHE_DESTINATION, typeLien, eTypeActionModification.Creation)
                        _oPlanning.ColModifLiens.Add(col)
                    End If
                    oLienLie.Decharger()

                End If
                oLien.Decharger()
            Next

            '01/02/2012
            _oClasseGestion.LiensSortants(True)

            ' The series link runs from the original to sub-task 2 with type FIN_DEBUT. It is
            ' recorded in the history and in ColModifLiens whether or not Valider lets it be
            ' saved.
            Dim oLienSerie As New claAppGestionLien(_oBag, _oPlanning)
            If oLienSerie.Ajouter(_oClasseGestion.Identifiant, _oClasseGestionFinale.Identifiant, eTypeLien.FIN_DEBUT) Then
                oHistorique = New claAppHistorique
                oHistorique.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Lien, oLienSerie.Enregistrement)
                _oPlanning.Historique.Ajouter_Element(oHistorique)
                If oLienSerie.Valider Then oLienSerie.Enregistrer()
                Dim col As New claModifLien(oLienSerie.Enregistrement.ID_TACHE_SOURCE, oLienSerie.Enregistrement.ID_TACHE_DESTINATION, oLienSerie.Enregistrement.TYPE_LIEN, eTypeActionModification.Creation)
                _oPlanning.ColModifLiens.Add(col)
            End If
            oLienSerie.Decharger()


        Else
            ' Parallel split: every incoming and outgoing link of the original is duplicated onto
            ' sub-task 2 with the same type and duration, and the original's links are kept.
            ' Example: A→T→B gives A→T, A→T2, T→B and T2→B.
            For Each oLien In _oClasseGestion.LiensEntrants(False)
                Dim oLienCopie As New claAppGestionLien(_oBag, _oPlanning)
                If oLien.EstCharger AndAlso oLienCopie.Ajouter(oLien.Enregistrement.ID_TACHE_SOURCE, _oClasseGestionFinale.Identifiant, oLien.Enregistrement.TYPE_LIEN) Then
                    oLienCopie.Enregistrement.DUREE_LIEN = oLien.Enregistrement.DUREE_LIEN

                    oHistorique = New claAppHistorique
                    oHistorique.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Lien, oLienCopie.Enregistrement)
                    _oPlanning.Historique.Ajouter_Element(oHistorique)

                    If oLienCopie.Valider Then oLienCopie.Enregistrer()

                    '22/12/2010
                    Dim col As New claModifLien(oLienCopie.Enregistrement.ID_TACHE_SOURCE, oLienCopie.Enregistrement.ID_TACHE_DESTINATION, oLienCopie.Enregistrement.TYPE_LIEN, eTypeActionModification.Creation)
                    _oPlanning.ColModifLiens.Add(col)
                End If
                oLienCopie.Decharger()
            Next

            For Each oLien In _oClasseGestion.LiensSortants(False)

                Dim oLienCopie As New claAppGestionLien(_oBag, _oPlanning)
                If oLien.EstCharger AndAlso oLienCopie.Ajouter(_oClasseGestionFinale.Identifiant, oLien.Enregistrement.ID_TACHE_DESTINATION, oLien.Enregistrement.TYPE_LIEN) Then
                    oLienCopie.Enregistrement.DUREE_LIEN = oLien.Enregistrement.DUREE_LIEN

                    oHistorique = New claAppHistorique
                    oHistorique.Initialiser(eTypeActionModification.Creation, eTypeElementModification.Lien, oLienCopie.Enregistrement)
                    _oPlanning.Historique.Ajouter_Element(oHistorique)

                    If oLienCopie.Valider Then oLienCopie.Enregistrer()

                    '22/12/2010
                    Dim col As New claModifLien(oLienCopie.Enregistrement.ID_TACHE_SOURCE, oLienCopie.Enregistrement.ID_TACHE_DESTINATION, oLienCopie.Enregistrement.TYPE_LIEN, eTypeActionModification.Creation)
                    _oPlanning.ColModifLiens.Add(col)
                End If
                oLienCopie.Decharger()
            Next
        End If


        ' The original is flagged as fully modified and sub-task 2 as a creation, so the planning
        ' knows to refresh one and add the other.
        Dim oModifTache As New claModifTache(_oClasseGestion.Identifiant)
        oModifTache.ModifierTout()
        _oPlanning.ColModifTache.Add(oModifTache)
        oModifTache = New claModifTache(_oClasseGestionFinale.Identifiant)
        oModifTache.Action = eTypeActionModification.Creation
        oModifTache.ModifierTout()
        _oPlanning.ColModifTache.Add(oModifTache)

        '15/11/2010 on recalcule les contraintes des taches subdivisées sinon la tache initiale aura toujours
        'les mêmes dates de fixation au plus tard
        _oClasseGestion.Recalcul_Dates_Contraintes()
        _oClasseGestionFinale.Recalcul_Dates_Contraintes()

        '24/11/2010 il faut retirer les contraintes deja existantes sur les deux taches
        '13/12/2010
        _oClasseGestion.Valider()
        _oClasseGestionFinale.Valider()

        ' This second save writes what Recalcul_Dates_Contraintes and Valider changed after the
        ' first save.
        _oClasseGestion.Enregistrer()
        _oClasseGestionFinale.Enregistrer()

        Return True
    End Function
    ''' <summary>
    ''' Sub-task 1 shows the complement and sub-task 2 the rate, in two-digit format. Example: 30
    ''' shows "70%" and "30%"; 5 shows "95%" and "05%".
    ''' </summary>
    Private Sub f_Actualise_Repartition(ByRef p_Repartion As Integer)
        Me.lbl_prct_Initial.Text = String.Format("{0:00}%", 100 - p_Repartion)
        Me.lbl_prct_Final.Text = String.Format("{0:00}%", p_Repartion)
    End Sub
    ''' <summary>
    ''' Clamps the caller's variable in place through ByRef. Example: 120 becomes 99 and -5 becomes
    ''' 0, so sub-task 1 keeps at least 1% of the split.
    ''' </summary>
    Private Sub f_Controle_Repartition(ByRef p_intRepartition As Integer)
        If p_intRepartition > 99 Then
            p_intRepartition = 99
        End If
        If p_intRepartition < 0 Then
            p_intRepartition = 0
        End If
    End Sub
    ''' <summary>
    ''' Clamps the rate, then splits quantity and duration according to the planning type. The final
    ''' rate is written back through ByRef and shown on the labels and the slider. The optional
    ''' flags skip the quantity split, to keep user-entered quantities, or the duration split.
    ''' Duration writes also require that the sub-task's passage has not been edited directly.
    ''' </summary>
    Private Sub f_Recalcul_Repartition(ByRef p_Repartion As Integer, Optional ByVal p_blnAjusteQuantite As Boolean = True, Optional ByVal p_blnAjusteDuree As Boolean = True)
        Dim DureeInitial As Integer
        Dim DureeFinale As Integer
        Dim QteInitial As Integer
        Dim QteFinale As Integer

        Me.f_Controle_Repartition(p_Repartion)


        ' Production with a planned quantity. Example: 7 planned at 50% gives a final quantity of
        ' CInt(3.5) = 4 and an initial quantity of 3. The rate is corrected to Fix(400/7) = 57,
        ' and a 60-minute passage splits as Ceiling(34.2) = 35 for sub-task 2 and 25 for sub-task
        ' 1.
        If _oPlanning.Type_Planning = eTypePlanning.Production AndAlso Me.qte_Prevu_Originale.Valeur > 0 Then
            If p_blnAjusteQuantite Then
                QteFinale = CInt(qte_Prevu_Originale.Valeur * p_Repartion / 100)
                QteInitial = CInt(qte_Prevu_Originale.Valeur - QteFinale)
                Me.qte_Prevue_Initiale.Valeur = QteInitial
                Me.qte_Prevue_Finale.Valeur = QteFinale
                'on met à jour la répartition : correction du pourcentage car vu que le % est 
                'arrondi au dizaine dans la zone de texte, on repart sur un % réel pour éviter
                'des écarts de quantité
                p_Repartion = CInt(Fix(((QteFinale * 100) / Me.qte_Prevu_Originale.Valeur)))
            Else
                QteInitial = Me.qte_Prevue_Initiale.Valeur
                QteFinale = Me.qte_Prevue_Finale.Valeur
            End If

            ' The managers get the quantities even when they come unchanged from the fields, so
            ' both stay in step with what is displayed.
            _oClasseGestion.Quantite_Prevue = QteInitial
            _oClasseGestionFinale.Quantite_Prevue = QteFinale

            DureeFinale = CInt(Math.Ceiling(ctl_Tache_Originale.Duree_Passage_Prevue * p_Repartion / 100))
            DureeInitial = ctl_Tache_Originale.Duree_Passage_Prevue - DureeFinale
            If p_blnAjusteDuree Then
                ' In production planning a manager's duration changes only when its
                ' Imposer_Duree_Passage_Prevue is set.
                If _oClasseGestion.Imposer_Duree_Passage_Prevue And Not _blnBlockChangementInitiale Then _oClasseGestion.Duree_Passage_Prevue = DureeInitial
                If _oClasseGestionFinale.Imposer_Duree_Passage_Prevue And Not _blnBlockChangementFinale Then _oClasseGestionFinale.Duree_Passage_Prevue = DureeFinale
            End If

        ElseIf _oPlanning.Type_Planning = eTypePlanning.Production AndAlso Me.qte_Prevu_Originale.Valeur = 0 Then
            ' Without a quantity the duration uses CInt rounding instead of Ceiling. Example: 45
            ' minutes at 50% gives CInt(22.5) = 22 for sub-task 2 and 23 for sub-task 1.
            DureeFinale = CInt(ctl_Tache_Originale.Duree_Passage_Prevue * p_Repartion / 100)
            DureeInitial = ctl_Tache_Originale.Duree_Passage_Prevue - DureeFinale
            If p_blnAjusteDuree Then
                If _oClasseGestion.Imposer_Duree_Passage_Prevue And Not _blnBlockChangementInitiale Then _oClasseGestion.Duree_Passage_Prevue = DureeInitial
                If _oClasseGestionFinale.Imposer_Duree_Passage_Prevue And Not _blnBlockChangementFinale Then _oClasseGestionFinale.Duree_Passage_Prevue = DureeFinale
            End If

        ElseIf Not _oPlanning.Type_Planning = eTypePlanning.Production OrElse _oClasseGestion.Mode = eTachePassageMode.Passages_Multiple Then
            ' Outside production planning the durations are split regardless of
            ' Imposer_Duree_Passage_Prevue, still subject to the direct-edit flags.
            DureeFinale = CInt(ctl_Tache_Originale.Duree_Passage_Prevue * p_Repartion / 100)
            DureeInitial = ctl_Tache_Originale.Duree_Passage_Prevue - DureeFinale
            If p_blnAjusteDuree Then
                If Not _blnBlockChangementInitiale Then _oClasseGestion.Duree_Passage_Prevue = DureeInitial
                If Not _blnBlockChangementFinale Then _oClasseGestionFinale.Duree_Passage_Prevue = DureeFinale
            End If
        End If
        Me.f_Actualise_Repartition(p_Repartion)

        ' The guard is raised so that moving the slider here does not re-enter this method through
        ' ValueChanged. It is lowered on exit whatever its value was on entry.
        _blnActionEncours = True
        Me.trk_Repartition.Value = p_Repartion
        _blnActionEncours = False
    End Sub
    Private Sub f_Recalcul_Quantite_Repartition(ByRef p_Repartion As Integer)
        Dim DureeFinale As Integer
        Dim DureeInitial As Integer
        If Me.rdo_Machine_Identique.Checked Then
        End If
        If _oClasseGestion.Imposer_Duree_Passage_Prevue = False Then
        End If
        If ctl_Tache_Originale.Duree_Passage_Prevue > 0 Then
            DureeFinale = CInt(ctl_Tache_Originale.Duree_Passage_Prevue * p_Repartion / 100)
            DureeInitial = ctl_Tache_Originale.Duree_Passage_Prevue - DureeFinale
            _oClasseGestion.Duree_Passage_Prevue = DureeInitial
            _oClasseGestionFinale.Duree_Passage_Prevue = DureeFinale
        End If

        Me.f_Controle_Repartition(p_Repartion)
    End Sub
    ''' <summary>
    ''' A slider move re-splits both quantity and duration, unless another handler is already
    ''' running.
    ''' </summary>
    Private Sub trk_Repartition_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trk_Repartition.ValueChanged
        If _blnActionEncours Then Exit Sub
        _blnActionEncours = True
        _blnBlockMessage = True
        f_Recalcul_Repartition(Me.trk_Repartition.Value)
        _blnBlockMessage = False
        _blnActionEncours = False
    End Sub
    ''' <summary>
    ''' Series split: sub-task 2 must use the original's resource, so the picker is locked. If the
    ''' manager refuses the change, the dialog falls back to a parallel split.
    ''' </summary>
    Private Sub rdo_Machine_Identique_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Machine_Identique.CheckedChanged
        If _blnActionEncours Then Exit Sub
        _blnActionEncours = True
        Me.ctl_Ressource.ReadOnly = Me.rdo_Machine_Identique.Checked
        Me.f_Change_Image()
        If rdo_Machine_Identique.Checked Then
            If _oClasseGestion IsNot Nothing AndAlso _oClasseGestionFinale.ChangeCodeRessource(_oClasseGestion.Code_Ressource) = False Then
                Me.rdo_Machine_Differente.Checked = True
            End If
        End If
        _blnActionEncours = False
    End Sub

    Private Sub rdo_Machine_Differente_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Machine_Differente.CheckedChanged
        If _blnActionEncours Then Exit Sub
        _blnActionEncours = True
        ' The picker is locked only while the series option is selected.
        Me.ctl_Ressource.ReadOnly = Me.rdo_Machine_Identique.Checked
        Me.f_Change_Image()

        If rdo_Machine_Identique.Checked Then
            ' Series: sub-task 2 takes the original's resource. Parallel: it takes the picker's
            ' current code. Any refusal forces the parallel option and unlocks the picker.
            If _oClasseGestionFinale.ChangeCodeRessource(_oClasseGestion.Code_Ressource, True, System.Windows.Forms.DialogResult.No) = False Then
                Me.rdo_Machine_Differente.Checked = True
                Me.ctl_Ressource.ReadOnly = False
            End If
        Else
            If _oClasseGestionFinale.ChangeCodeRessource(ctl_Ressource.GetCode, True, System.Windows.Forms.DialogResult.No) = False Then
                Me.rdo_Machine_Differente.Checked = True
                Me.ctl_Ressource.ReadOnly = False
            End If
        End If
        _blnActionEncours = False
    End Sub
    Private Sub f_Change_Image()
        If Me.rdo_Machine_Identique.Checked Then
            Me.pic_Image.Image = My.Resources.Images.machine_identique
        Else
            Me.pic_Image.Image = My.Resources.Images.machine_differente
        End If
    End Sub
    ''' <summary>
    ''' Rolls back and unloads both managers before closing with Cancel.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        _oClasseGestion.Annuler()
        _oClasseGestion.Decharger()
        _oClasseGestionFinale.Annuler()
        _oClasseGestionFinale.Decharger()
        Me.Close()
    End Sub
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' The dialog closes with OK only when validation and saving both succeed; otherwise it
        ' stays open for correction, except after a No answer in Formulaire_Valider.
        If Me.Formulaire_Valider Then
            If Me.Formulaire_Enregistrer Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub
    Private Sub frmDialogSubdiviserTache_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape behaves exactly like the cancel button.
        If e.KeyCode = Keys.Escape Then Me.btn_Annuler_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Prompts from sub-task 1's manager are titled with subdivision 1, and the box's answer is
    ''' returned through p_Args. While _blnBlockMessage is set, the answer is No and nothing is
    ''' shown.
    ''' </summary>
    Private Sub _oClasseGestion_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oClasseGestion.Message
        If Not _blnBlockMessage Then
            p_Args.Retour = MessageBox.Show(p_strMessage, _oBag.Local.GetText(My.Resources.ID_RES, "_#2041", "Subdivision de tâche : Subdivision %1", 1), p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        Else
            p_Args.Retour = Windows.Forms.DialogResult.No
        End If

    End Sub
    ''' <summary>
    ''' Short form of the same prompt, with no default button or options, and the same No answer
    ''' while messages are blocked.
    ''' </summary>
    Private Sub _oClasseGestion_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oClasseGestion.Message_Court
        If Not _blnBlockMessage Then
            p_Args.Retour = MessageBox.Show(p_strMessage, _oBag.Local.GetText(My.Resources.ID_RES, "_#2041", "Subdivision de tâche : Subdivision %1", 1), p_Boutons, p_Icon)
        Else
            p_Args.Retour = Windows.Forms.DialogResult.No
        End If
    End Sub

    ''' <summary>
    ''' Same as the sub-task 1 handler, with subdivision 2 in the title.
    ''' </summary>
    Private Sub _oClasseGestionFinale_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oClasseGestionFinale.Message
        If Not _blnBlockMessage Then
            p_Args.Retour = MessageBox.Show(p_strMessage, _oBag.Local.GetText(My.Resources.ID_RES, "_#2041", "Subdivision de tâche : Subdivision %1", 2), p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        Else
            p_Args.Retour = Windows.Forms.DialogResult.No
        End If
    End Sub
    ''' <summary>
    ''' Short prompt for sub-task 2; it answers No while messages are blocked.
    ''' </summary>
    Private Sub _oClasseGestionFinale_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oClasseGestionFinale.Message_Court
        If Not _blnBlockMessage Then
            p_Args.Retour = MessageBox.Show(p_strMessage, _oBag.Local.GetText(My.Resources.ID_RES, "_#2041", "Subdivision de tâche : Subdivision %1", 2), p_Boutons, p_Icon)
        Else
            p_Args.Retour = Windows.Forms.DialogResult.No
        End If
    End Sub
    ''' <summary>
    ''' Opens the resource detail for the picker's current code in edit mode, modally. The form is
    ''' disposed even when no code is set and nothing is shown.
    ''' </summary>
    Private Sub ctl_Ressource_Affiche_Code(ByRef sender As Object, ByVal e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelle) Handles ctl_Ressource.Affiche_Code
        Dim _frmDetailRessource As New frmDetailRessource(_oBag, _oPlanning, Nothing, New claPaletteDP)

        If ctl_Ressource.GetCode.Trim.Length > 0 Then
            _frmDetailRessource.Formulaire_Configurer(eModeSaisie.Modification, ctl_Ressource.GetCode)
            _frmDetailRessource.ShowDialog(Me.ParentForm)
        End If
        _frmDetailRessource.Dispose()
    End Sub

    ''' <summary>
    ''' Sub-task 2's manager must accept the code before the picker takes it; a refusal cancels the
    ''' change.
    ''' </summary>
    Private Sub ctl_Ressource_Avant_Changement_Code(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCancelCodeLibelle) Handles ctl_Ressource.Avant_Changement_Code
        If _oClasseGestionFinale.ChangeCodeRessource(e.Code) = False Then e.blnCancel = True
    End Sub

    ''' <summary>
    ''' If the manager rejects the new code, the picker is reset to the manager's current resource
    ''' so the display and the task stay in step.
    ''' </summary>
    Private Sub ctl_Ressource_Changement_Code(ByRef sender As Object, ByRef e As System.EventArgs) Handles ctl_Ressource.Changement_Code
        If _oClasseGestionFinale.ChangeCodeRessource(ctl_Ressource.GetCode) = False Then Me.ctl_Ressource.SetCode(_oClasseGestionFinale.Code_Ressource)
    End Sub

    ''' <summary>
    ''' The resource picker is rebuilt each time. When the task has an activity code, it offers
    ''' resources compatible with that activity as option 1 and all resources as option 2. Any other
    ''' sender gets a generic code/label picker.
    ''' </summary>
    Private Sub ctl_Ressource_NouveauCodeLibellePicker(ByRef sender As Object, ByVal e As System.EventArgs) Handles ctl_Ressource.NouveauCodeLibellePicker
        If sender Is Me.ctl_Ressource Then
            DirectCast(sender, CalreVo.Controls.VsCodeLibellePicker).Picker = New frmPickerRessource(_oBag, _oPlanning)
            Me.ctl_Ressource.SupprimmeFiltre()
            Me.ctl_Ressource.SupprimmeOption()

            If _oClasseGestion.Code_Activite.Trim.Length > 0 Then
                If _oPlanning.Type_Planning = eTypePlanning.Production Then
                    Me.ctl_Ressource.Ajoute_Option(1, _oBag.Local.GetText(My.Resources.ID_RES, "_#1318", "Les machines compatibles avec l'opération « %1 »", _oClasseGestion.Activite.Enregistrement.LIB_ACTIVITE), True, _oClasseGestion.Code_Activite)
                    Me.ctl_Ressource.Ajoute_Option(2, _oBag.Local.GetText(My.Resources.ID_RES, "_#1319", "Toutes les machines"))
                Else
                    Me.ctl_Ressource.Ajoute_Option(1, _oBag.Local.GetText(My.Resources.ID_RES, "_#2042", "Les '%1' compatibles avec l'opération « %2 »", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Mode_Affiche)), _oClasseGestion.Activite.Enregistrement.LIB_ACTIVITE), True, _oClasseGestion.Code_Activite)
                    Me.ctl_Ressource.Ajoute_Option(2, _oBag.Local.GetText(My.Resources.ID_RES, "_#2043", "Tous les '%1'", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Mode_Affiche))))
                End If
            End If
        Else
            DirectCast(sender, CalreVo.Controls.VsCodeLibellePicker).Picker = New frmPickerCodeLib(_oBag)
        End If
    End Sub
    ''' <summary>
    ''' Sub-task 2 gets the remainder, and the rounded rate re-splits durations only, keeping the
    ''' typed quantities. Example: 100 planned with 35 typed gives 65 for sub-task 2, labels 35%/65%
    ''' and durations split at 65%. Empty text or no planned quantity does nothing.
    ''' </summary>
    Private Sub qte_Prevue_Initiale_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles qte_Prevue_Initiale.Validated
        If _blnActionEncours Then Exit Sub
        _blnActionEncours = True
        Dim iTxRepartitionCalculer As Integer
        If Me.qte_Prevue_Initiale.BoxText.Trim.Length > 0 Then
            If Me.qte_Prevu_Originale.Valeur > 0 Then
                'on calcule la quantité finale
                Me.qte_Prevue_Finale.Valeur = Me.qte_Prevu_Originale.Valeur - CInt(Me.qte_Prevue_Initiale.BoxText)
                'on met à jour la répartition : correction du pourcentage car vu que le % est 
                'arrondi au dizaine dans la zone de texte, on repart sur un % réel pour éviter
                'des écarts de quantité
                iTxRepartitionCalculer = CInt(Math.Round(((Me.qte_Prevue_Finale.Valeur / Me.qte_Prevu_Originale.Valeur) * 100), 0))
                'Appel a f_Recalcul_Repartition pour mettre a jour les % et ajuster les durees

                _blnBlockMessage = True
                f_Recalcul_Repartition(iTxRepartitionCalculer, False, True)
                _blnBlockMessage = False


            End If
        End If
        _blnActionEncours = False
    End Sub


    ''' <summary>
    ''' Mirror of the sub-task 1 handler. Example: 100 planned with 20 typed here gives 80 for
    ''' sub-task 1 and a rate of Round(20) = 20.
    ''' </summary>
    Private Sub qte_Prevue_Finale_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles qte_Prevue_Finale.Validated
        If _blnActionEncours Then Exit Sub
        _blnActionEncours = True
        Dim iTxRepartitionCalculer As Integer
        If Me.qte_Prevue_Finale.BoxText.Trim.Length > 0 Then
            If Me.qte_Prevu_Originale.Valeur > 0 Then
                'on calcule la quantité finale
                Me.qte_Prevue_Initiale.Valeur = Me.qte_Prevu_Originale.Valeur - CInt(Me.qte_Prevue_Finale.BoxText)
                'on met à jour la répartition : correction du pourcentage car vu que le % est 
                'arrondi au dizaine dans la zone de texte, on repart sur un % réel pour éviter
                'des écarts de quantité
                iTxRepartitionCalculer = CInt(Math.Round(((CInt(Me.qte_Prevue_Finale.BoxText) / Me.qte_Prevu_Originale.Valeur) * 100), 0))
                'Appel a f_Recalcul_Repartition pour mettre a jour les % et ajuster les durees

                _blnBlockMessage = True
                f_Recalcul_Repartition(iTxRepartitionCalculer, False, True)
                _blnBlockMessage = False


            End If
        End If
        _blnActionEncours = False
    End Sub

    ''' <summary>
    ''' Only values above the original planned quantity are clamped. Example: 100 planned with 150
    ''' typed gives 99 and 1; exactly 100 is not caught here.
    ''' </summary>
    Private Sub qte_Prevue_Initiale_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles qte_Prevue_Initiale.ValidatingValue
        If Me.qte_Prevu_Originale.Valeur > 0 Then
            If CInt(e.Value) > Me.qte_Prevu_Originale.Valeur Then
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2044", "Vous avez saisi une valeur dépassant la quantité prévue de la tâche originale, la quantité sera tronquée."), "DirectPlanning 2")
                Me.qte_Prevue_Initiale.Valeur = Me.qte_Prevu_Originale.Valeur - 1
                Me.qte_Prevue_Finale.Valeur = 1

            End If
        End If
    End Sub
    ''' <summary>
    ''' Sub-task 1 keeps Fix(1%) of the plan and sub-task 2 the rest. Example: 100 planned gives 1
    ''' and 99; 50 planned gives Fix(0.5) = 0 and 50.
    ''' </summary>
    Private Sub qte_Prevue_Finale_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles qte_Prevue_Finale.ValidatingValue
        If Me.qte_Prevu_Originale.Valeur > 0 Then
            If CInt(e.Value) > Me.qte_Prevu_Originale.Valeur Then
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2044", "Vous avez saisi une valeur dépassant la quantité prévue de la tâche originale, la quantité sera tronquée."), "DirectPlanning 2")
                Me.qte_Prevue_Finale.Valeur = Me.qte_Prevu_Originale.Valeur - Fix(Me.qte_Prevu_Originale.Valeur * 0.01)
                Me.qte_Prevue_Initiale.Valeur = Fix(Me.qte_Prevu_Originale.Valeur * 0.01)

            End If
        End If
    End Sub
    ''' <summary>
    ''' In maintenance planning, sub-task 2's passage is capped at one less than the original,
    ''' sub-task 1 gets the remainder, and the Ceiling rate only refreshes the labels and slider.
    ''' Example: original 100 with 40 entered gives 60 and 40, shown as 60%/40%. In every planning
    ''' type, later recalculations no longer overwrite sub-task 2's duration.
    ''' </summary>
    Private Sub ctl_Tache_Finale_Change_Passage(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctl_Tache_Finale.Change_Passage
        If _oPlanning.Type_Planning = eTypePlanning.Maintenance Then
            'ici la passage change, il faut modifier le passage de la tache originale
            If ctl_Tache_Finale.Duree_Passage_Prevue >= ctl_Tache_Originale.Duree_Passage_Prevue - 1 Then
                Me._oClasseGestionFinale.Duree_Passage_Prevue = ctl_Tache_Originale.Duree_Passage_Prevue - 1
            Else
                Me._oClasseGestionFinale.Duree_Passage_Prevue = Me.ctl_Tache_Finale.Duree_Passage_Prevue
            End If
            Me._oClasseGestion.Duree_Passage_Prevue = Me.ctl_Tache_Originale.Duree_Passage_Prevue - Me.ctl_Tache_Finale.Duree_Passage_Prevue

            Dim iTxRepartitionCalculer As Integer = CInt(Math.Ceiling(((Me._oClasseGestionFinale.Duree_Passage_Prevue / ctl_Tache_Originale.Duree_Passage_Prevue) * 100)))

            _blnBlockMessage = True
            f_Recalcul_Repartition(iTxRepartitionCalculer, False, False)
            _blnBlockMessage = False
        End If
        _blnBlockChangementFinale = True

    End Sub

    ''' <summary>
    ''' Mirror for sub-task 1: it is capped at the full original passage, and sub-task 2 gets the
    ''' remainder. Example: original 90 with 30 entered gives 60 for sub-task 2, rate Round(66.67) =
    ''' 67. Sub-task 1's duration is then protected from later recalculations.
    ''' </summary>
    Private Sub ctl_Tache_Initiale_Change_Passage(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctl_Tache_Initiale.Change_Passage
        If _oPlanning.Type_Planning = eTypePlanning.Maintenance Then
            'iciu la passage change, il faut modifier le passage de la tache originale
            If Me.ctl_Tache_Initiale.Duree_Passage_Prevue >= Me.ctl_Tache_Originale.Duree_Passage_Prevue Then
                Me._oClasseGestion.Duree_Passage_Prevue = Me.ctl_Tache_Originale.Duree_Passage_Prevue
            Else
                Me._oClasseGestion.Duree_Passage_Prevue = Me.ctl_Tache_Initiale.Duree_Passage_Prevue
            End If
            Me._oClasseGestionFinale.Duree_Passage_Prevue = Me.ctl_Tache_Originale.Duree_Passage_Prevue - Me.ctl_Tache_Initiale.Duree_Passage_Prevue

            Dim iTxRepartitionCalculer As Integer = CInt(Math.Round(((Me._oClasseGestionFinale.Duree_Passage_Prevue / Me.ctl_Tache_Originale.Duree_Passage_Prevue) * 100), 0))

            _blnBlockMessage = True
            f_Recalcul_Repartition(iTxRepartitionCalculer, False, False)
            _blnBlockMessage = False
        End If
        _blnBlockChangementInitiale = True

    End Sub
End Class
