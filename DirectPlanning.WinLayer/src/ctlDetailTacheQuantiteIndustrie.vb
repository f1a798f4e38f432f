' Shows and edits the quantity, duration and rate figures of one task in a detail panel with two
' tabs: the first compares planned and realised values, and the second shows the updated plan.
' Charger takes a claAppGestionTache, copies its values into the editors and picks the
' remaining-time method. Control_Agencer and Actualise_Affichage later rebuild visibility, units,
' colours and values from that same object when their flags ask for it. Edits flow the other way:
' Validated, CheckedChanged and progress-bar mouse handlers write straight into the management
' object. The shared flag _blnActionEnCours is raised during each bulk refresh so that the events
' it triggers do not write values back.
Imports DirectPlanning.AppLayer
''' <summary>
''' Implements IDetailTacheBase, so a host panel can drive it through Charger, Control_Agencer,
''' Localiser, Verrouiller, Actualise_Affichage and Sauvegarder without knowing the concrete
''' control.
''' </summary>
Public Class ctlDetailTacheQuantiteIndustrie
    Implements IDetailTacheBase
    ''' <summary>
    ''' Source of localised texts. Every GetText call in Localiser and Control_Agencer reads through
    ''' this bag, which is set only by the two-argument constructor.
    ''' </summary>
    Private _obag As claBag
    ''' <summary>
    ''' Planning context that supplies the input mode, the restricted-access flag, the current user
    ''' and the system registry defaults used by Charger and Verrouiller.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' Re-entrancy guard. While it is True, the change and validation handlers exit early, so
    ''' values pushed into editors by Charger or Actualise_Affichage are not written back into the
    ''' management object.
    ''' </summary>
    Private _blnActionEnCours As Boolean

    ''' <summary>
    ''' Task management object bound by Charger. It is Nothing until then, which is why
    ''' Control_Agencer and Actualise_Affichage test it before use.
    ''' </summary>
    Private _oClasseGestion As claAppGestionTache
    ''' <summary>
    ''' Set by a mouse press on the progress bar. The move and release handlers act only after it
    ''' has been set.
    ''' </summary>
    Private _blnPrgDown As Boolean

#Region "Propriétés de l'interface"

    ''' <summary>
    ''' Parameterless refresh of the realised quantity and the progress label. Unlike the interface
    ''' overload, it does not raise _blnActionEnCours.
    ''' </summary>
    Private Sub Actualise_Affichage()
        Me.txt_Quantite_Realise.Valeur = Me._oClasseGestion.Quantite_Realisee
        ' The {0:d} format prints the integral progress without decimals, so a DEGRE_AVANCEMENT of
        ' 45 gives "45%".
        Me.lbl_Progression_Realiser.Text = String.Format("{0:d}%", Me._oClasseGestion.Enregistrement.DEGRE_AVANCEMENT)
    End Sub

#Region "Evènements"

    Public Event Change_Planifier As IDetailTacheBase.Change_PlanifierEventHandler Implements IDetailTacheBase.Change_Planifier

    Public Event Change_Verrou As IDetailTacheBase.Change_VerrouEventHandler Implements IDetailTacheBase.Change_Verrou

    Public Event Change_Code_Ressource As IDetailTacheBase.Change_Code_RessourceEventHandler Implements IDetailTacheBase.Change_Code_Ressource

    Public Event Change_Code_Activite As IDetailTacheBase.Change_Code_ActiviteEventHandler Implements IDetailTacheBase.Change_Code_Activite

    Public Event ClickMarqueur As IDetailTacheBase.ClickMarqueurEventHandler Implements IDetailTacheBase.ClickMarqueur

#End Region

#End Region

#Region "Constructeurs"

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Raz_Controle()
    End Sub

    ''' <summary>
    ''' Chains to the designer constructor first, so all child controls exist before the context
    ''' fields are stored. No task is bound until Charger runs.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        Me.New()
        Me._obag = p_oBag
        Me._oPlanning = p_oPlanning
        Me._blnActionEnCours = False
        Me._oClasseGestion = Nothing
    End Sub

#End Region

#Region "Méthodes de l'interface"

    ''' <summary>
    ''' Fills both tabs from p_oDetail under the re-entrancy guard and always returns True. The
    ''' guard stops the editors' CheckedChanged and Validated handlers from pushing the loaded
    ''' values back.
    ''' </summary>
    Public Function Charger(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean _
        Implements IDetailTacheBase.Charger

        Me._blnActionEnCours = True

        Me._oClasseGestion = p_oDetail

        'onglet 1
        Me.txt_Quantite_Prevu.Valeur = p_oDetail.Quantite_Prevue
        Me.prg_Realiser.Etat_Avancement = p_oDetail.Etat_Avancement
        Me.lbl_Progression_Realiser.Text = String.Format("{0:d}%", Me.prg_Realiser.Etat_Avancement)
        ' At 100 % the "finished" box is ticked and locked. Below 100 it is not cleared here, so
        ' it keeps whatever state it had before the load.
        If p_oDetail.Etat_Avancement = 100 Then
            Me.chk_Quantite_Termine.ReadOnly = True
            Me.chk_Quantite_Termine.Checked = True
        End If
        Me.txt_Quantite_Realise.Valeur = p_oDetail.Quantite_Realisee
        Me.tps_Reglage_Prevu.Valeur = p_oDetail.Duree_Reglage_Prevue
        Me.tps_Passage_Prevu.Valeur = p_oDetail.Duree_Passage_Prevue
        Me.tps_Total_Prevu.Valeur = p_oDetail.Duree_Total_Prevue
        Me.tps_Passage_Prevu_Pour_Avancement.Valeur = Me._oClasseGestion.Duree_Passage_Prevue_Pour_Etat_Avancement
        Me.tps_Reglage_Realise.Valeur = p_oDetail.Duree_Reglage_Realise
        Me.tps_Passage_Realise.Valeur = p_oDetail.Duree_Passage_Realise
        Me.tps_Total_Realise.Valeur = p_oDetail.Duree_Total_Realise
        Me.chk_Reglage_Realise_Termine.Checked = p_oDetail.Reglage_Realiser_Terminer
        'onglet 2
        Me.tps_Reglage_Planifie.Valeur = p_oDetail.Duree_Reglage_Planifie
        Me.tps_Passage_Planifie.Valeur = p_oDetail.Duree_Passage_Planifie
        Me.tps_Total_Planifie.Valeur = p_oDetail.Duree_Total_Planifie

        Me.tps_Arret_Realise.Valeur = p_oDetail.Duree_Arrets_Realise

        ' A rate of zero or less is shown as 0 and its editor is hidden. Control_Agencer later
        ' recomputes the visibility of the planned rate from Cadence_Prevue in the same way.
        If p_oDetail.Cadence_Prevue > 0 Then
            Me.tps_Cadence_Prevu.Valeur = p_oDetail.Cadence_Prevue
        Else
            Me.tps_Cadence_Prevu.Valeur = 0
            Me.tps_Cadence_Prevu.Visible = False
        End If
        If p_oDetail.Cadence_Realisee > 0 Then
            Me.tps_Cadence_Realise.Valeur = p_oDetail.Cadence_Realisee
        Else
            Me.tps_Cadence_Realise.Valeur = 0
            Me.tps_Cadence_Realise.Visible = False
        End If

        ' A method value of 0 means none was chosen for this task. The default is then read from
        ' the system registry and written into p_oDetail itself, so the choice sticks to the
        ' object and not only to the display.
        If p_oDetail.Methode_Calcul_Duree_Restante = 0 Then
            p_oDetail.Methode_Calcul_Duree_Restante = _
                Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.TACHES, eSousChapitreSysRegistre_General.GENERAL, eCleSysRegistre_Taches.CALCUL_RESTANT_METHODE)
        End If
        ' The remaining time is computed only after the method is settled, because
        ' Calcul_Temps_Restant depends on Methode_Calcul_Duree_Restante.
        Me.tps_Calc_Restant.Valeur = p_oDetail.Calcul_Temps_Restant()
        ' Exactly one radio button is ticked. DureeRealiseePourcent selects the first one, and
        ' every other method value falls back to the second.
        If p_oDetail.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureeRealiseePourcent Then
            Me.rdo_Planifier_1.Checked = True
        Else
            Me.rdo_Planifier_2.Checked = True
        End If

        Me._blnActionEnCours = False

        Return True
    End Function

    ''' <summary>
    ''' Applies the display mode, the lock state, unit labels and the colour of the realised rate.
    ''' Later assignments override the Select block: for example, the planned rate stays hidden
    ''' whenever Cadence_Prevue is 0, whatever the mode.
    ''' </summary>
    Public Sub Control_Agencer() Implements IDetailTacheBase.Control_Agencer
        If Me._oClasseGestion Is Nothing Then Exit Sub
        Select Case Me._oClasseGestion.Mode
            Case eModeAffichageDetailTache.Standard
                Me.txt_Quantite_Prevu.Visible = False
                Me.pnl_Quantite_realise.Visible = False
                Me.lin_Quantite_Top_Gauche.Visible = False
                Me.lin_Quantite_Top_Centre.Visible = False
                Me.tps_Cadence_Prevu.Visible = False
                Me.tps_Cadence_Realise.Visible = False

            Case eModeAffichageDetailTache.Chantier
                Me.txt_Quantite_Prevu.Visible = True
                Me.pnl_Quantite_realise.Visible = True
                Me.lin_Quantite_Top_Gauche.Visible = True
                Me.lin_Quantite_Top_Centre.Visible = True
                Me.tps_Cadence_Prevu.Visible = True
                Me.tps_Cadence_Realise.Visible = True

            Case eModeAffichageDetailTache.Recettage
                Me.txt_Quantite_Prevu.Visible = True
                Me.pnl_Quantite_realise.Visible = True
                Me.lin_Quantite_Top_Gauche.Visible = True
                Me.lin_Quantite_Top_Centre.Visible = True
                Me.tps_Cadence_Prevu.Visible = True
                Me.tps_Cadence_Realise.Visible = True

            Case eModeAffichageDetailTache.Industrie
                Me.txt_Quantite_Prevu.Visible = True
                Me.pnl_Quantite_realise.Visible = True
                Me.lin_Quantite_Top_Gauche.Visible = True
                Me.lin_Quantite_Top_Centre.Visible = True
                Me.tps_Cadence_Prevu.Visible = True
                Me.tps_Cadence_Realise.Visible = True
        End Select
        ' Locking is reapplied on every layout pass, using the management object's own lock flag.
        Me.Verrouiller(Me._oClasseGestion.Verrouiller)

        Me.tps_Cadence_Prevu.Visible = (Me._oClasseGestion.Cadence_Prevue > 0)

        ' Passes the current progress as the %1 argument, so a task at 40 % gets a label built
        ' from "pour %1 %" with 40.
        Me.tps_Passage_Prevu_Pour_Avancement.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1340", "pour %1 %", Me._oClasseGestion.Etat_Avancement)
        ' The planned run time for the current progress is shown only strictly between 0 and 100 %
        ' and only when a planned run time exists. At 0 or 100 % it would add nothing to the
        ' total.
        Me.tps_Passage_Prevu_Pour_Avancement.Visible = ((Me._oClasseGestion.Etat_Avancement > 0) And (Me._oClasseGestion.Etat_Avancement < 100) And (Me._oClasseGestion.Duree_Passage_Prevue > 0))

        Me.txt_Quantite_Prevu.LabelUnite = Me._oClasseGestion.Libelle_Unite_Oeuvre
        Me.txt_Quantite_Realise.LabelUnite = Me._oClasseGestion.Libelle_Unite_Oeuvre
        ' Rate editors show units per hour. For example, a work unit labelled "pcs" gives "pcs/h".
        Me.tps_Cadence_Prevu.LabelUnite = Me._oClasseGestion.Libelle_Unite_Oeuvre & "/h"
        Me.tps_Cadence_Realise.LabelUnite = Me._oClasseGestion.Libelle_Unite_Oeuvre & "/h"

        ' Forced visible here so that only the quality indicator below decides whether the
        ' realised rate is hidden.
        Me.tps_Cadence_Realise.Visible = True


        Me.lbl_Pourcentage_de_la_cadence_prevue.Visible = (Me._oClasseGestion.Cadence_Prevue > 0)

        Me.lbl_Pourcentage_de_la_cadence_prevue.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1341", "%1 % de la cadence prévue", Me._oClasseGestion.Pourcentage_de_la_cadence_prevue)

        ' Indicator 0 hides the realised rate and its percentage. Values 1 to 3 colour it orange,
        ' yellow or light green. Value 4 uses pure green when a planned rate exists and lemon
        ' chiffon when there is nothing to compare against. Any other value leaves the previous
        ' colour.
        Select Case Me._oClasseGestion.Indicateur_Qualite_Cadence_Realisee
            Case 0
                Me.tps_Cadence_Realise.Visible = False
                Me.lbl_Pourcentage_de_la_cadence_prevue.Visible = False
            Case 1
                Me.tps_Cadence_Realise.BoxRoBackColor = Drawing.Color.Orange
            Case 2
                Me.tps_Cadence_Realise.BoxRoBackColor = Drawing.Color.Yellow
            Case 3
                Me.tps_Cadence_Realise.BoxRoBackColor = Drawing.Color.LightGreen
            Case 4
                If Me._oClasseGestion.Cadence_Prevue > 0 Then
                    Me.tps_Cadence_Realise.BoxRoBackColor = Drawing.Color.FromArgb(0, 255, 0)
                Else
                    Me.tps_Cadence_Realise.BoxRoBackColor = Drawing.Color.LemonChiffon
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets every caption from resource keys, with French fallback texts. The texts are read
    ''' through the bag given at construction rather than through the p_oBag parameter.
    ''' </summary>
    Public Sub Localiser(ByRef p_oBag As DirectPlanning.claBag) Implements IDetailTacheBase.Localiser
        ' MODULE : "Onglet 1-Quantité"
        Me.lbl_Quantite_Top_Gauche.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1342", "Planification initiale prévue")
        Me.lin_Quantite_Top_Gauche.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1330", "Quantité engagée prévue")
        Me.txt_Quantite_Prevu.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1343", "Quantité prévue")
        Me.lin_Quantite_Bas_Gauche.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1344", "Durées prévues")
        Me.tps_Reglage_Prevu.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1345", "Réglage prévu")
        Me.tps_Passage_Prevu.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1346", "Passage prévu")
        Me.tps_Total_Prevu.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1347", "Total prévu")
        Me.tps_Cadence_Prevu.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1348", "Cadence prévue")

        Me.lbl_Quantite_Top_Centre.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1349", "Réalisé ( production déjà constatée )")
        Me.lin_Quantite_Top_Centre.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1350", "Quantité engagée réalisée")
        Me.txt_Quantite_Realise.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1351", "Quantité réalisée")
        Me.lbl_Titre_Progression_Realiser.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#0386", "Avancement :")
        Me.chk_Quantite_Termine.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1352", "Production terminée")

        Me.lin_Quantite_Bas_Centre.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1353", "Durées réalisées")
        Me.tps_Reglage_Realise.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1354", "Réglage réalisé")
        Me.chk_Reglage_Realise_Termine.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1355", "Réglage terminé")
        Me.tps_Passage_Realise.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1356", "Passage réalisé")
        Me.tps_Arret_Realise.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1357", "dont arrêts")
        Me.tps_Total_Realise.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1358", "Total réalisé")
        Me.tps_Cadence_Realise.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1359", "Cadence réalisée")

        'MODULE "Onglet 2-Planifié"

        Me.lbl_Quantite_Top_Droite.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1360", "Planification actualisée")
        Me.lbl_planifie_explication.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1361", "La durée prévue actualisée est la somme de la durée réalisée et d'une évaluation de la durée restante.")
        Me.lbl_Planifier.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1362", "Cette durée restante est calculée en se basant sur :")
        Me.rdo_Planifier_1.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1363", "la cadence réelle déjà constatée (hors arrêts)")
        Me.rdo_Planifier_2.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1364", "la cadence théorique prévue")
        Me.lin_Quantite_Bas_Droite.Text = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1365", "Durées prévues actualisées")
        Me.tps_Reglage_Planifie.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1366", "Réglage actualisé")
        Me.tps_Passage_Planifie.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1367", "Passage actualisé")
        Me.tps_Calc_Restant.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1368", "dont restant")
        Me.tps_Total_Planifie.LabelText = Me._obag.Local.GetText(My.Resources.ID_RES, "_#1369", "Total actualisé")
    End Sub

    Public Sub Raz_Controle() Implements IDetailTacheBase.Raz_Controle

    End Sub

    ''' <summary>
    ''' Returns True without reading the editors, since edits are written into the management object
    ''' as soon as each control validates.
    ''' </summary>
    Public Function Sauvegarder(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Sauvegarder
        Return True
    End Function

    ''' <summary>
    ''' Decides read-only state from the planning's input mode rather than from p_blnVerrou. The
    ''' lock flag only affects the two radio buttons at the end.
    ''' </summary>
    Public Sub Verrouiller(ByVal p_blnVerrou As Boolean) Implements IDetailTacheBase.Verrouiller

        ' Fields become read-only in consultation mode, except for a planning with restricted
        ' access, which may still enter realised figures while consulting.
        Dim p_blnAjr As Boolean = (Me._oPlanning.ModeSaisie = eModeSaisie.CONSULTATION)
        If Me._oPlanning.Acces_Restreint Then
            p_blnAjr = False
        End If

        Me.txt_Quantite_Realise.ReadOnly = p_blnAjr
        Me.chk_Quantite_Termine.ReadOnly = p_blnAjr
        ' The realised set-up time also stays read-only while "set-up finished" is ticked, which
        ' mirrors what the checkbox handler does.
        Me.tps_Reglage_Realise.ReadOnly = p_blnAjr Or Me.chk_Reglage_Realise_Termine.Checked
        Me.chk_Reglage_Realise_Termine.ReadOnly = p_blnAjr
        Me.tps_Arret_Realise.ReadOnly = p_blnAjr
        Me.tps_Passage_Realise.ReadOnly = p_blnAjr

        Me.prg_Realiser.Enabled = Not (p_blnAjr)

        ' Overrides the earlier assignment to the same box: once progress reaches 100 % it stays
        ' locked in every mode.
        If (Me._oClasseGestion.Etat_Avancement < 100) Then
            Me.chk_Quantite_Termine.ReadOnly = p_blnAjr
        Else
            Me.chk_Quantite_Termine.ReadOnly = True
        End If

        ' In consultation mode the remaining-time method cannot be changed, even with restricted
        ' access. Otherwise the caller's lock flag decides.
        If Me._oPlanning.ModeSaisie = eModeSaisie.CONSULTATION Then
            Me.rdo_Planifier_1.Enabled = False
            Me.rdo_Planifier_2.Enabled = False
        Else
            Me.rdo_Planifier_1.Enabled = Not (p_blnVerrou)
            Me.rdo_Planifier_2.Enabled = Not (p_blnVerrou)
        End If
    End Sub

#End Region

#Region "Traitement des events Controles"

    Private Sub txt_Quantite_Realise_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Quantite_Realise.Validated
        ' Skipped while a refresh is filling the editor, so loading a task never counts as a user
        ' edit.
        If Me._blnActionEnCours Then Exit Sub

        Me._blnActionEnCours = True
        ' CInt rounds to the nearest integer with ties to even, so an entry of 12.5 is stored as
        ' 12 and 13.5 as 14.
        Me._oClasseGestion.Quantite_Realisee = CInt(Me.txt_Quantite_Realise.Valeur)

        Me._blnActionEnCours = False
    End Sub
    Private Sub prg_Realiser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prg_Realiser.MouseDown
        If Me._blnActionEnCours Then Exit Sub
        ' Records that the press started on the bar, so a drag that merely passes over it does not
        ' change the progress.
        Me._blnPrgDown = True
    End Sub
    Private Sub prg_Realiser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prg_Realiser.MouseMove
        If Me._blnActionEnCours Or (Not Me._blnPrgDown) Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Maps the horizontal pointer position to a percentage of the bar width. With a
            ' 200-pixel bar, X = 50 gives 25, and X = 101 gives 50.5, which CInt rounds to 50.
            Dim iPourcentage As Integer = CInt(e.Location.X / Me.prg_Realiser.Width * 100)
            Me._oClasseGestion.Etat_Avancement = iPourcentage
        End If
    End Sub
    Private Sub prg_Realiser_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prg_Realiser.MouseUp
        If Me._blnActionEnCours Or (Not Me._blnPrgDown) Then Exit Sub
        ' Applies the same position-to-percentage mapping on release, so the final progress
        ' matches the point where the button was let go.
        Dim iPourcentage As Integer = CInt(e.Location.X / Me.prg_Realiser.Width * 100)
        Me._oClasseGestion.Etat_Avancement = iPourcentage
    End Sub
    Private Sub chk_Quantite_Termine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Quantite_Termine.CheckedChanged
        If Me._blnActionEnCours Then Exit Sub
        ' Only ticking has an effect and it sets progress to 100. Unticking does not lower the
        ' progress.
        If Me.chk_Quantite_Termine.Checked Then
            Me._oClasseGestion.Etat_Avancement = 100
        End If
    End Sub

#Region "Propriétés de l'interface"


    ''' <summary>
    ''' Refreshes the parts of the display selected by the bit flags in eType, under the re-entrancy
    ''' guard. Each And test is true whenever any of the tested bits is set in eType.
    ''' </summary>
    Public Sub Actualise_Affichage(ByVal eType As eTypeActualisation) Implements IDetailTacheBase.Actualise_Affichage

        Me._blnActionEnCours = True

        If Me._oClasseGestion IsNot Nothing Then
            ' Any layout-related flag (layout, input mode, industry or site entry, or detail
            ' display mode) triggers a full Control_Agencer pass before the values are updated.
            If (eType And (eTypeActualisation.Agencer Or eTypeActualisation.SaisieMode Or eTypeActualisation.SaisieIndustrie Or eTypeActualisation.SaisieChantier Or eTypeActualisation.ModeAffichageDetailTache)) Then
                Me.Control_Agencer()
            End If
            ' ---------------------------------------------------------------
            ' Mise à jour des quantités et durées prévues
            ' ---------------------------------------------------------------
            If (eType And eTypeActualisation.Prevu) Then
                Me.txt_Quantite_Prevu.Valeur = Me._oClasseGestion.Quantite_Prevue
                Me.tps_Passage_Prevu.Valeur = Me._oClasseGestion.Duree_Passage_Prevue
                Me.tps_Reglage_Prevu.Valeur = Me._oClasseGestion.Duree_Reglage_Prevue
                Me.tps_Total_Prevu.Valeur = Me._oClasseGestion.Duree_Total_Prevue
                Me.tps_Cadence_Prevu.Valeur = Me._oClasseGestion.Cadence_Prevue

                ' Recomputed with the other planned values, because this figure depends on both
                ' the planned run time and the current progress.
                Me.tps_Passage_Prevu_Pour_Avancement.Valeur = Me._oClasseGestion.Duree_Passage_Prevue_Pour_Etat_Avancement

            End If
            ' ---------------------------------------------------------------
            ' Mise à jour des quantités et durées réalisés
            ' ---------------------------------------------------------------
            If (eType And eTypeActualisation.Realise) Then
                Me.lbl_Progression_Realiser.Text = String.Format("{0:d}%", Me._oClasseGestion.Etat_Avancement)
                Me.prg_Realiser.Etat_Avancement = Me._oClasseGestion.Etat_Avancement
                Me.txt_Quantite_Realise.Valeur = Me._oClasseGestion.Quantite_Realisee

                ' CETTE PARTIE ETAIT AVANT LA CLASSE 
                If Me._oPlanning.ModeSaisie <> eModeSaisie.CONSULTATION Then
                    If (Me._oClasseGestion.Etat_Avancement < 100) Then
                        Me.chk_Quantite_Termine.ReadOnly = False
                        Me.chk_Quantite_Termine.Checked = False
                    Else
                        Me.chk_Quantite_Termine.ReadOnly = True
                        Me.chk_Quantite_Termine.Checked = True
                    End If
                Else
                    If (Me._oClasseGestion.Etat_Avancement < 100) Then
                        ' In consultation mode the box stays editable below 100 % only for a user
                        ' whose access test reports restricted access, which matches the exception
                        ' in Verrouiller.
                        If Not (Me._oPlanning.Utilisateur_Courant.Test_Acces_Restreint()) Then
                            Me.chk_Quantite_Termine.ReadOnly = True
                        Else
                            Me.chk_Quantite_Termine.ReadOnly = False
                        End If

                        Me.chk_Quantite_Termine.Checked = False
                    Else
                        Me.chk_Quantite_Termine.Checked = True
                    End If
                End If

                Me.tps_Passage_Realise.Valeur = Me._oClasseGestion.Duree_Passage_Realise
                Me.tps_Reglage_Realise.Valeur = Me._oClasseGestion.Duree_Reglage_Realise
                Me.tps_Total_Realise.Valeur = Me._oClasseGestion.Duree_Total_Realise
                Me.tps_Cadence_Realise.Valeur = Me._oClasseGestion.Cadence_Realisee
            End If
            ' ---------------------------------------------------------------
            ' Mise à jour des durées planifiées
            ' ---------------------------------------------------------------
            If (eType And eTypeActualisation.Planifie) Then
                Me.tps_Passage_Planifie.Valeur = Me._oClasseGestion.Duree_Passage_Planifie
                Me.tps_Reglage_Planifie.Valeur = Me._oClasseGestion.Duree_Reglage_Planifie
                Me.tps_Total_Planifie.Valeur = Me._oClasseGestion.Duree_Total_Planifie
                ' The remaining time is recalculated with the other planned durations, because it
                ' depends on the realised figures and on the chosen method.
                Me.tps_Calc_Restant.Valeur = Me._oClasseGestion.Calcul_Temps_Restant()
            End If
            ' ---------------------------------------------------------------
            ' Mise à jour de l'affichage de la zone "Planifié"
            ' ---------------------------------------------------------------
            If ((eType And eTypeActualisation.AffichageSynoptique) Or (eType And eTypeActualisation.Realise)) Then
                ' The choice of remaining-time method is hidden when it cannot matter: no progress
                ' yet, no realised run time, or a finished task. For example, a task at 40 % with
                ' 0 realised run time hides the radio buttons.
                If Me._oClasseGestion.Etat_Avancement = 0 Or _
                    Me._oClasseGestion.Duree_Passage_Realise = 0 OrElse _
                    Me._oClasseGestion.Etat_Avancement = 100 Then
                    Me.lbl_planifie_explication.Visible = False
                    Me.lbl_Planifier.Visible = False
                    Me.rdo_Planifier_1.Visible = False
                    Me.rdo_Planifier_2.Visible = False
                Else
                    Me.lbl_planifie_explication.Visible = True
                    Me.lbl_Planifier.Visible = True
                    Me.rdo_Planifier_1.Visible = True
                    Me.rdo_Planifier_2.Visible = True
                End If
            End If

        End If
        ' Lowered even when no task is bound, so a call before Charger leaves the handlers active.
        Me._blnActionEnCours = False
    End Sub

#End Region

#End Region

#Region "Traitement des events Controles"

    Private Sub tps_Reglage_Realise_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Reglage_Realise.Validated
        If Me._blnActionEnCours Then Exit Sub
        ' Writes the set-up time straight through. Any totals or remaining time derived from it
        ' appear only after the next Actualise_Affichage.
        Me._oClasseGestion.Duree_Reglage_Realise = Me.tps_Reglage_Realise.Valeur
    End Sub

    Private Sub tps_Passage_Realise_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Passage_Realise.Validated
        If Me._blnActionEnCours Then Exit Sub
        Me._oClasseGestion.Duree_Passage_Realise = Me.tps_Passage_Realise.Valeur
    End Sub

    Private Sub tps_Arret_Realise_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Arret_Realise.Validated
        If Me._blnActionEnCours Then Exit Sub
        ' If no run time has been recorded yet, entering stops raises the run time to the same
        ' value first. For example, 30 minutes of stops on a task with 0 run time sets both to 30,
        ' so the stops never exceed the run time.
        If ((Me._oClasseGestion.Duree_Passage_Realise = 0) And (Me.tps_Arret_Realise.Valeur > 0)) Then
            Me._oClasseGestion.Duree_Passage_Realise = CInt(Me.tps_Arret_Realise.Valeur)
        End If
        Me._oClasseGestion.Duree_Arrets_Realise = CInt(Me.tps_Arret_Realise.Valeur)
    End Sub


    Private Sub rdo_Planifier_1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Planifier_1.CheckedChanged
        ' Exits both while loading, when Charger ticks a button, and before any task is bound.
        If Me._blnActionEnCours OrElse Me._oClasseGestion Is Nothing Then Exit Sub
        If Me.rdo_Planifier_1.Checked Then
            Me._oClasseGestion.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureeRealiseePourcent
        End If
    End Sub

    Private Sub rdo_Planifier_2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Planifier_2.CheckedChanged
        If Me._blnActionEnCours OrElse Me._oClasseGestion Is Nothing Then Exit Sub
        If Me.rdo_Planifier_2.Checked Then
            ' The second radio button maps to the difference-from-planned-duration method.
            ' Together with the first handler, this keeps the stored method in line with whichever
            ' button the user ticks.
            Me._oClasseGestion.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureePrevueDifference
        End If
    End Sub

    ''' <summary>
    ''' Rejects stops longer than an existing realised run time before Validated runs. With 20
    ''' minutes of run time, an entry of 30 is refused and focus stays in the field. With 0 run time
    ''' nothing is checked here, and the Validated handler raises the run time instead.
    ''' </summary>
    Private Sub tps_Arret_Realise_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tps_Arret_Realise.Validating
        If Me._blnActionEnCours OrElse Me._oClasseGestion Is Nothing Then Exit Sub
        If ((Me._oClasseGestion.Duree_Passage_Realise < Me.tps_Arret_Realise.Valeur) AndAlso (Me._oClasseGestion.Duree_Passage_Realise > 0)) Then
            System.Windows.Forms.MessageBox.Show(Me.ParentForm, Me._obag.Local.GetText(My.Resources.ID_RES, "_#1370", "Le temps d'arrêts saisi ne peut pas être supérieur au temps déjà réalisé."), _
                                                 Me._obag.Local.GetText(My.Resources.ID_RES, "_#1371", "Erreur de saisie"), _
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            ' Cancelling the validation keeps focus in the field and stops the Validated handler
            ' from storing the rejected value.
            e.Cancel = True
        End If
    End Sub

    Private Sub chk_Reglage_Realise_Termine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Reglage_Realise_Termine.CheckedChanged
        ' This handler has no _blnActionEnCours guard, so setting Checked in Charger also writes
        ' back to the management object. Verrouiller also keeps tps_Reglage_Realise read-only
        ' while this box is ticked.
        Me._oClasseGestion.Reglage_Realiser_Terminer = Me.chk_Reglage_Realise_Termine.Checked
        Me.tps_Reglage_Realise.ReadOnly = Me.chk_Reglage_Realise_Termine.Checked
    End Sub


#Region "Approche avec le dessin sur la ProgressBar"
    ''' <summary>
    ''' Suspends the parent form's layout for the length of a drag on the progress bar, so repeated
    ''' updates do not relayout the form at each step. The matching ResumeLayout is in the end
    ''' handler.
    ''' </summary>
    Private Sub prg_Realiser_Etat_Avancement_Start(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Realiser.Etat_Avancement_Start_Changing

        Me.ParentForm.SuspendLayout()

    End Sub
    Private Sub prg_Realiser_Etat_Avancement_End(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Realiser.Etat_Avancement_End_Changing
        ' The progress is read before focus moves, so the value that gets stored is the one the
        ' drag ended on.
        Dim iAvancement As Integer = Me.prg_Realiser.Etat_Avancement
        If Not Me.ParentForm.ActiveControl Is Nothing Then
            ' Moving focus away from the active control runs its validation events, so a pending
            ' edit in another field is committed before the new progress is stored.
            Me.ParentForm.ActiveControl.SelectNextControl(Me.ParentForm.ActiveControl, True, True, True, True)
        End If
        Me._oClasseGestion.Etat_Avancement = iAvancement
        ' Passing True also performs any layout that was deferred during the drag.
        Me.ParentForm.ResumeLayout(True)
    End Sub
    Private Sub prg_Realiser_Etat_Avancement_Change(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Realiser.Etat_Avancement_Change
    End Sub

#End Region

#End Region

End Class
