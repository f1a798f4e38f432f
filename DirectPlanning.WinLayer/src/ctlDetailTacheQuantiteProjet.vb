' Shows and edits the quantitative side of a task: progress percentage, planned, realised and
' updated durations, stoppage time and remaining time. Charger copies values from the task record
' into the controls and keeps the claAppGestionTache object; user edits on the progress bar,
' duration fields, done box and radio buttons are written back to that object. Actualise_Affichage
' refreshes only the sections selected by its flags. While _blnActionEnCours is set, the event
' handlers return early so loaded values are not written back. Charger must run before any member
' that uses _oClasseGestion.
Imports CalreVo.Controls

Public Class ctlDetailTacheQuantiteProjet
    Inherits System.Windows.Forms.UserControl

    Implements IDetailTacheBase

#Region "Variables Globales et Private"
    ''' <summary>
    ''' Read by Localiser, Control_Agencer and the validation message; only the two-argument
    ''' constructor sets it, so those members need that constructor.
    ''' </summary>
    Private _obag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Private _oClasseGestion As claAppGestionTache
    ''' <summary>
    ''' Set to True while Charger or Actualise_Affichage fills the controls, and back to False at
    ''' their end; every handler that writes to _oClasseGestion checks it first.
    ''' </summary>
    Private _blnActionEnCours As Boolean
    ''' <summary>
    ''' Set by a mouse press on the progress bar; the move and release handlers do nothing until it
    ''' is True.
    ''' </summary>
    Private _blnPrgDown As Boolean

#End Region

#Region "Constructeur"
    Public Sub New()
        ' Cet appel est requis par le Concepteur de composants.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Raz_Controle()
    End Sub

    ''' <summary>
    ''' Calls the parameterless constructor first, so InitializeComponent and Raz_Controle run
    ''' before the bag and planning are stored.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)
        Me.New()
        _obag = p_oBag
        _oPlanning = p_oPlanning
    End Sub

#End Region

#Region "Interface Implementation"
    ''' <summary>
    ''' Evènement sur changement de durée 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Change_Planifier As IDetailTacheBase.Change_PlanifierEventHandler Implements IDetailTacheBase.Change_Planifier
    ''' <summary>
    ''' Evènement sur changement de verrou 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Change_Verrou As IDetailTacheBase.Change_VerrouEventHandler Implements IDetailTacheBase.Change_Verrou

    Public Event Change_Code_Ressource As IDetailTacheBase.Change_Code_RessourceEventHandler Implements IDetailTacheBase.Change_Code_Ressource

    Public Event Change_Code_Activite As IDetailTacheBase.Change_Code_ActiviteEventHandler Implements IDetailTacheBase.Change_Code_Activite

    Public Event ClickMarqueur As IDetailTacheBase.ClickMarqueurEventHandler Implements IDetailTacheBase.ClickMarqueur

    Public Function Charger(ByRef p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Charger
        ' Raised so that setting the radio buttons below does not fire their CheckedChanged
        ' handlers and overwrite the method.
        _blnActionEnCours = True

        _oPlanning = p_oPlanning
        _oClasseGestion = p_oDetail

        '-------------------------------
        ' Quantitatif
        '-------------------------------

        prg_Realiser.Etat_Avancement = p_oDetail.Enregistrement.DEGRE_AVANCEMENT
        ' "{0:d}" formats the integer progress without decimals, e.g. 45 gives "45%".
        lbl_Progression_Realiser.Text = String.Format("{0:d}%", prg_Realiser.Etat_Avancement)

        tps_Passage_Prevu.Valeur = p_oDetail.Enregistrement.DUREE_PASSAGE_PREVUE

        tps_Passage_Realise.Valeur = p_oDetail.Enregistrement.DUREE_PASSAGE_REALISEE

        tps_Passage_Planifie.Valeur = p_oDetail.Enregistrement.DUREE_PASSAGE_PLANIFIEE

        tps_Arret_Realise.Valeur = p_oDetail.Enregistrement.DUREE_ARRETS_REALISEE

        ' Zero means no method has been chosen for this task; the default is read from the system
        ' registry and stored on the task object.
        If p_oDetail.Methode_Calcul_Duree_Restante = 0 Then
            p_oDetail.Methode_Calcul_Duree_Restante = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Valeur_par_Defaut, eCleSysRegistre_Taches.Methode_Calcul_Duree_Restante)

        End If

        ' Remaining time comes from the task object's calculation, not from the record, and is
        ' read after the method has been settled.
        tps_Calc_Restant.Valeur = _oClasseGestion.Calcul_Temps_Restant

        ' Any method value other than DureeRealiseePourcent selects the second option.
        If p_oDetail.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureeRealiseePourcent Then
            rdo_Planifier_1.Checked = True
        Else
            rdo_Planifier_2.Checked = True
        End If

        _blnActionEnCours = False

        Return True

    End Function

    ''' <summary>
    ''' The label's %1 placeholder takes the current progress, e.g. 40 gives "pour 40 %" with the
    ''' default text; the field shows only for progress strictly between 0 and 100.
    ''' </summary>
    Public Sub Control_Agencer() Implements IDetailTacheBase.Control_Agencer
        tps_Passage_Prevu_Pour_Avancement.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1340", "pour %1 %", CStr(_oClasseGestion.Etat_Avancement))
        tps_Passage_Prevu_Pour_Avancement.Valeur = _oClasseGestion.Duree_Passage_Prevue_Pour_Etat_Avancement
        tps_Passage_Prevu_Pour_Avancement.Visible = If(_oClasseGestion.Etat_Avancement > 0 AndAlso _oClasseGestion.Etat_Avancement < 100, True, False)
    End Sub

    ''' <summary>
    ''' Each text is looked up by its key in the resource set, with the French text as the fallback.
    ''' </summary>
    Public Sub Localiser(ByRef p_oBag As claBag) Implements IDetailTacheBase.Localiser
        '-------------------------------
        ' Quantitatif
        '-------------------------------
        lbl_Quantite_Top_Gauche.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1342", "Planification initiale prévue")     'Planification initiale prévue
        lin_Quantite_Bas_Gauche.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1311", "Durée prévue")     'Durée prévue
        tps_Passage_Prevu.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1311", "Durée prévue")     'Durée prévue

        lbl_Quantite_Top_Centre.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1372", "Réalisé ( déjà constaté )")     'Réalisé ( déjà constaté )
        lin_Avancement.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0386", "Avancement")     'Avancement
        lbl_Titre_Progression_Realiser.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0386", "Avancement :")     'Avancement
        chk_Quantite_Termine.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1373", "Tâche terminée")     'Tâche terminée
        lin_Quantite_Bas_Centre.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1374", "Durée réalisée")     'Durée réalisée
        tps_Passage_Realise.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1374", "Durée réalisée")     'Durée réalisée
        tps_Arret_Realise.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1357", "dont arrêts")     'dont arrêts

        lbl_Quantite_Top_Droite.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1360", "Planification actualisée")     'Planification actualisée
        lbl_planifie_explication.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1361", "La durée prévue actualisée est la somme de la durée réalisée et d'une évaluation de la durée restante.")     'La durée prévue actualisée est la somme de la durée réalisée et d'une évaluation de la durée restante.
        lbl_Planifier.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1362", "Cette durée restante est calculée en se basant sur :")     'Cette durée restante est calculée en se basant sur :
        rdo_Planifier_1.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1375", "le temps réalisé déjà constaté (hors arrêts)")     'le temps réalisé déjà constaté (hors arrêts)
        rdo_Planifier_2.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1376", "le temps théorique prévu")     'le temps théorique prévu
        lin_Quantite_Bas_Droite.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#1377", "Durée prévue actualisée")     'Durée prévue actualisée
        tps_Passage_Planifie.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1312", "Durée actualisée")     'Durée actualisée
        tps_Calc_Restant.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1368", "dont restant")     'dont restant

    End Sub

    Public Sub Raz_Controle() Implements IDetailTacheBase.Raz_Controle

    End Sub

    ''' <summary>
    ''' Returns True without reading the controls; edits reach the task object through the Validated
    ''' and CheckedChanged handlers as they happen.
    ''' </summary>
    Public Function Sauvegarder(ByRef p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Sauvegarder
        Return True
    End Function

    ''' <summary>
    ''' Locking makes the realised durations and the done box read-only and disables both method
    ''' options; planned and updated durations are not touched.
    ''' </summary>
    Public Sub Verrouiller(ByVal p_blnVerrou As Boolean) Implements IDetailTacheBase.Verrouiller

        chk_Quantite_Termine.ReadOnly = p_blnVerrou
        tps_Arret_Realise.ReadOnly = p_blnVerrou
        tps_Passage_Realise.ReadOnly = p_blnVerrou
        rdo_Planifier_1.Enabled = Not p_blnVerrou
        rdo_Planifier_2.Enabled = Not p_blnVerrou
    End Sub


    '-------------------------------------------------
    ' Quantitatif
    '-------------------------------------------------

#Region "Avancement Progress"

    Private Sub prg_Realiser_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles prg_Realiser.MouseDown
        If _blnActionEnCours Then Exit Sub
        _blnPrgDown = True
    End Sub

    Private Sub prg_Realiser_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles prg_Realiser.MouseMove
        'Action non disponible pendant les traitements de changement d'état sur la classe appelante
        If _blnActionEnCours Or Not _blnPrgDown Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Converts the pointer's X position into a percentage of the bar width, e.g. X = 50 on
            ' a 200-pixel bar gives 50 / 200 * 100 = 25; CInt rounds the result to an integer.
            Dim Etat_Avancement As Integer = CInt(e.Location.X / prg_Realiser.Width * 100)
            _oClasseGestion.Etat_Avancement = Etat_Avancement
        End If
    End Sub

    Private Sub prg_Realiser_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles prg_Realiser.MouseUp
        Dim Etat_Avancement As Integer
        Dim PosCourante As Point = e.Location

        If _blnActionEnCours Or Not _blnPrgDown Then Exit Sub
        ' Same conversion as during the drag, so a click without movement still sets the progress;
        ' unlike the move handler, any mouse button is accepted here.
        Etat_Avancement = CInt(PosCourante.X / prg_Realiser.Width * 100)
        _oClasseGestion.Etat_Avancement = Etat_Avancement
    End Sub
#End Region

    ''' <summary>
    ''' The flags are tested with a bitwise And, so one call can refresh several sections at once.
    ''' </summary>
    Public Sub Actualise_Affichage(eType As eTypeActualisation) Implements IDetailTacheBase.Actualise_Affichage

        _blnActionEnCours = True

        '----------------------------------------------
        ' Mode Quantitatif
        '----------------------------------------------
        If (eType And eTypeActualisation.onEtatAvancement) <> 0 Then
            lbl_Progression_Realiser.Text = String.Format("{0:d}%", _oClasseGestion.Etat_Avancement)

            ' Realised durations become read-only only in Agenda mode when Test_Acces_Restreint
            ' returns False; in every other case they are editable.
            If _oPlanning.ModeSaisie = eModeSaisie.Agenda AndAlso Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint Then
                'mode Agenda avec un compte Restreint
                tps_Passage_Realise.ReadOnly = True
                tps_Arret_Realise.ReadOnly = True
            Else
                'autre mode
                tps_Passage_Realise.ReadOnly = False
                tps_Arret_Realise.ReadOnly = False
            End If
            ' Assigned while _blnActionEnCours is True, so prg_Realiser_Etat_Avancement_Change
            ' ignores the change it raises.
            prg_Realiser.Etat_Avancement = _oClasseGestion.Etat_Avancement
            '------------------------------------------------------------------------------------
            ' Gestion des différents modes et droits restreind
            If _oPlanning.ModeSaisie <> eModeSaisie.Agenda Then
                'Mode normal, gestion en accès completquelconque
                If _oClasseGestion.Etat_Avancement < 100 Then
                    chk_Quantite_Termine.ReadOnly = False
                    chk_Quantite_Termine.Checked = False
                Else
                    chk_Quantite_Termine.ReadOnly = True
                    chk_Quantite_Termine.Checked = True
                End If

            ElseIf _oClasseGestion.Etat_Avancement < 100 Then
                'Mode Agenda ou autree ,ateé inférieur à 100, en accès restreind ou non
                If Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint Then
                    chk_Quantite_Termine.ReadOnly = True
                Else

                    chk_Quantite_Termine.ReadOnly = False
                End If
                chk_Quantite_Termine.Checked = False
            Else
                'Mode Agenda ou autree ,mais Qté Avncmnt ate=100, nécessairement en accès restreint , 
                chk_Quantite_Termine.Checked = True
            End If
            '----------------------------------------------------------------------------------------

        End If

        If (eType And eTypeActualisation.onDureePrevue) <> 0 Then
            tps_Passage_Prevu.Valeur = _oClasseGestion.Duree_Passage_Prevue
        End If

        ' Updated duration and remaining time are refreshed together, since the flag covers both
        ' values.
        If (eType And eTypeActualisation.onDureePlanifiee) <> 0 Then
            tps_Passage_Planifie.Valeur = _oClasseGestion.Duree_Passage_Planifie
            tps_Calc_Restant.Valeur = _oClasseGestion.Calcul_Temps_Restant
        End If

        ' Runs when either the method flag or the progress flag is set.
        If (eType And (eTypeActualisation.onMethodeDureeRestante Or eTypeActualisation.onEtatAvancement)) <> 0 Then
            ' The method options and their explanation are hidden when progress is 0 or 100 or no
            ' realised duration exists; e.g. 50 % with 4 h realised shows them, 50 % with 0 h
            ' hides them.
            If (_oClasseGestion.Etat_Avancement = 0) Or (_oClasseGestion.Duree_Passage_Realise = 0) OrElse (_oClasseGestion.Etat_Avancement = 100) Then
                lbl_planifie_explication.Visible = False
                lbl_Planifier.Visible = False
                rdo_Planifier_1.Visible = False
                rdo_Planifier_2.Visible = False
            Else
                lbl_planifie_explication.Visible = True
                lbl_Planifier.Visible = True
                rdo_Planifier_1.Visible = True
                rdo_Planifier_2.Visible = True
            End If
        End If
        _blnActionEnCours = False
    End Sub

    ''' <summary>
    ''' Runs only after validation has passed, pushing the entered realised duration into the task
    ''' object.
    ''' </summary>
    Private Sub tps_Passage_Realise_Validated(sender As Object, e As EventArgs) Handles tps_Passage_Realise.Validated
        _oClasseGestion.Duree_Passage_Realise = tps_Passage_Realise.Valeur
    End Sub

    Private Sub tps_Arret_Realise_Validated(sender As Object, e As EventArgs) Handles tps_Arret_Realise.Validated
        _oClasseGestion.Duree_Arrets_Realise = tps_Arret_Realise.Valeur
    End Sub

    ''' <summary>
    ''' Rejects a stoppage time greater than the realised duration, e.g. 3 h of stoppage against 2 h
    ''' realised; when the realised duration is 0 the check is skipped and any value is accepted.
    ''' </summary>
    Private Sub tps_Arret_Realise_Validating(sender As Object, e As CalreVo.Controls.VSCancelEventArgs) Handles tps_Arret_Realise.ValidatingValue
        If _blnActionEnCours Then Exit Sub
        If _oClasseGestion Is Nothing Then Exit Sub

        If (_oClasseGestion.Duree_Passage_Realise < tps_Arret_Realise.Valeur) AndAlso _oClasseGestion.Duree_Passage_Realise > 0 Then
            'Erreur de saisie cancel
            MessageBox.Show(Me.ParentForm, _obag.Local.GetText(My.Resources.ID_RES, "_#1370", "Le temps d'arrêts saisi ne peut pas être supérieur au temps déjà réalisé."), _obag.Local.GetText(My.Resources.ID_RES, "_#1371", "Erreur de saisie"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Tells the time control that the entered value is refused after the error message has
            ' been shown.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only checking the box acts, setting progress to 100; unchecking it changes nothing here.
    ''' </summary>
    Private Sub chk_Quantite_Termine_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Quantite_Termine.CheckedChanged
        If _blnActionEnCours Then Exit Sub
        If chk_Quantite_Termine.Checked Then
            _oClasseGestion.Etat_Avancement = 100
        End If
    End Sub

    ''' <summary>
    ''' Stores the method based on realised time; the option being unchecked raises this too and is
    ''' ignored by the Checked test.
    ''' </summary>
    Private Sub rdo_Planifier_1_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Planifier_1.CheckedChanged
        If _blnActionEnCours Then Exit Sub
        If _oClasseGestion Is Nothing Then Exit Sub

        If rdo_Planifier_1.Checked Then
            _oClasseGestion.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureeRealiseePourcent
        End If
    End Sub

    ''' <summary>
    ''' Stores the method based on the difference with the planned duration when the second option
    ''' is chosen.
    ''' </summary>
    Private Sub rdo_Planifier_2_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Planifier_2.CheckedChanged
        If _blnActionEnCours Then Exit Sub
        If _oClasseGestion Is Nothing Then Exit Sub
        If rdo_Planifier_2.Checked Then
            _oClasseGestion.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureePrevueDifference
        End If
    End Sub

    ''' <summary>
    ''' Reacts to the progress bar's own change event.
    ''' </summary>
    Private Sub prg_Realiser_Etat_Avancement_Change(ByRef sender As Object, e As System.EventArgs) Handles prg_Realiser.Etat_Avancement_Change
        If _blnActionEnCours Then Exit Sub
        Dim Etat_Avancement As Integer
        ' The bar value is read before the parent form's validation runs.
        Etat_Avancement = prg_Realiser.Etat_Avancement

        ' Validating the parent form first commits any pending edits in the duration fields
        ' through their Validated handlers, before the new progress is applied to the task object.
        Me.ParentForm.ValidateChildren()

        _oClasseGestion.Etat_Avancement = Etat_Avancement
    End Sub
#End Region


End Class
