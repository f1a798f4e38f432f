' Event handlers and helpers for the scheduling form. They save the form's settings to
' SysRegistre, reload per-quality-level settings into the expert configuration form, rank the
' computed solutions and fill the expert results grid. Most handlers share the _batch flag: a
' guarded handler returns at once while another guarded handler is running, so changes made by
' code do not trigger a second save. Settings follow a load-then-save order: ajusteParametres
' copies the stored values for the current quality level into _frmConfigExpert, and
' fm_enregistrerSession writes those controls back. Once scheduling has finished,
' rafraichirClassement sorts the solutions through _oOrdo, refills the grids and chart, and shows
' the first ranked solution.
Imports System.Threading.Thread
Imports VB = Microsoft.VisualBasic
Imports VSOrdo3
Imports VSOrdo3.ToolsOrdo

Partial Public Class frmOrdonnancementV3
    Inherits System.Windows.Forms.Form

#Region "Actions"

#Region "V2"

    ''' <summary>
    ''' Builds eight weighting rows, ID_LIGNE 0 to 7, over the four criteria Cmax, EUi, ETi and
    ''' Lmax, and stores them together under the counter w_intCpt. Rows 0 to 3 mix the criteria with
    ''' different weights. Rows 4 to 7 each put weight 1 on a single criterion and 0 on the others.
    ''' </summary>
    Public Sub Action_Coefficient_Par_Defaut(ByVal w_intCpt As Integer)

        ' One collection gathers all eight rows, so a single registry call can store them together
        ' after the last Add.
        Dim wCol As New VSOrdo3.COL_COEFF_ORDO_V3
        Dim wOBJ As VSOrdo3.COEFF_ORDO_V3
        'Ligne 0 Cmax
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 0
        wOBJ.COEFF_CMAX = 0.25
        wOBJ.COEFF_EUI = 0.25
        wOBJ.COEFF_ETI = 0.25
        wOBJ.COEFF_LMAX = 0.25
        wCol.Add(wOBJ)
        'Ligne 1 Mixte
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 1
        wOBJ.COEFF_CMAX = 0.33
        wOBJ.COEFF_EUI = 0.33
        wOBJ.COEFF_ETI = 0.33
        wOBJ.COEFF_LMAX = 0.1
        wCol.Add(wOBJ)
        'Ligne 2 Mixte
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 2
        wOBJ.COEFF_CMAX = 0.7
        wOBJ.COEFF_EUI = 0.5
        wOBJ.COEFF_ETI = 0.25
        wOBJ.COEFF_LMAX = 0.1
        wCol.Add(wOBJ)
        'Ligne 3 Mixte
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 3
        wOBJ.COEFF_CMAX = 0.3
        wOBJ.COEFF_EUI = 0.3
        wOBJ.COEFF_ETI = 0.7
        wOBJ.COEFF_LMAX = 0
        wCol.Add(wOBJ)
        'Ligne 4 Individuel CMAX
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 4
        wOBJ.COEFF_CMAX = 1
        wOBJ.COEFF_EUI = 0
        wOBJ.COEFF_ETI = 0
        wOBJ.COEFF_LMAX = 0
        wCol.Add(wOBJ)
        'Ligne 5 Individuel EUi
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 5
        wOBJ.COEFF_CMAX = 0
        wOBJ.COEFF_EUI = 1
        wOBJ.COEFF_ETI = 0
        wOBJ.COEFF_LMAX = 0
        wCol.Add(wOBJ)
        'Ligne 6 Individuel ETi
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 6
        wOBJ.COEFF_CMAX = 0
        wOBJ.COEFF_EUI = 0
        wOBJ.COEFF_ETI = 1
        wOBJ.COEFF_LMAX = 0
        wCol.Add(wOBJ)
        'Ligne 7 Individuel Lmax
        wOBJ = New VSOrdo3.COEFF_ORDO_V3
        wOBJ.ID_LIGNE = 7
        wOBJ.COEFF_CMAX = 0
        wOBJ.COEFF_EUI = 0
        wOBJ.COEFF_ETI = 0
        wOBJ.COEFF_LMAX = 1
        wCol.Add(wOBJ)
        'Ajout dans SYSREGISTRE
        _oPlanning.SysRegistre.Set_Tous_Coefficient_Ordo_V3(w_intCpt, wCol)
        'On n'a pas fait 'Set_Valeur_Registre' pour ne pas ajouter 3 fois la  ligne COEFF_DEFAUT !!

    End Sub


    ''' <summary>
    ''' Hands this form's shared state (the parameters, the main thread reference, the event handle
    ''' and the scheduler) to _frmBP before configuring it. ShowDialog keeps this method blocked
    ''' until _frmBP closes.
    ''' </summary>
    Private Sub ThreadProc()

        _frmBP.v_param = _param
        _frmBP.v_threadPrincipal = _threadPrincipal
        _frmBP.v_eventHandle = _eventHandle
        _frmBP.Ordo = _oOrdo
        _frmBP.Formulaire_Configurer()
        _frmBP.BringToFront()
        ' Opens the dialog at this form's screen position.
        _frmBP.Location = Location
        _frmBP.ShowDialog()

    End Sub

    ''' <summary>
    ''' The expert coefficient grid must hold at least one row, otherwise no criterion is selected
    ''' and scheduling does not start. After scheduling, the main window goes behind and this form
    ''' is brought forward.
    ''' </summary>
    Private Sub btn_ordonnancer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ordonnancer.Click

        If _frmConfigExpert.gri_Coefficient.Rows.Count = 0 Then
            MsgBox(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#2480", "Veuillez sélectionner au moins un critère à optimiser"), MsgBoxStyle.Exclamation, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"))
        Else
            Me.Action_Ordonnancer()
            Me._oMain.SendToBack()
            Me.Activate()
            Me.BringToFront()
        End If

    End Sub

    Private Sub btn_fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both "view solution" buttons share this handler.
    ''' </summary>
    Private Sub btn_voirSolution_Click(sender As Object, e As EventArgs) Handles btn_voirSolution2.Click, btn_voirSolution.Click
        Me.Action_AfficherSolutionSelectionnee()
    End Sub

    ''' <summary>
    ''' Replaces this form with the compact frmOrdonnancementReduit. The compact form gets a copy of
    ''' the quality grid's first three columns and a reference back to this form. This form is then
    ''' hidden, not closed.
    ''' </summary>
    Private Sub btn_restore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_restore.Click

        Me._frmReduit = New frmOrdonnancementReduit
        ' The grid location is treated as client coordinates of the form and turned into screen
        ' coordinates. Moving the point up by the label height makes the compact window start
        ' where the quality title sits.
        Dim point As Point = Me.PointToScreen(Me.gri_qualite.Location)
        point.Y -= (Me.lbl_qualite.Height)
        Me._frmReduit.Location = point
        Me._frmReduit.frmOrdonnancement = Me

        'Remplissage de la table
        Dim ligne As DataGridViewRow
        Dim ligneToAdd As DataGridViewRow
        For Each ligne In Me.gri_qualite.Rows
            ' Rows.Add() returns the index of the new empty row, which is then filled cell by
            ' cell.
            Dim i As Integer = Me._frmReduit.table.Rows.Add()
            ligneToAdd = Me._frmReduit.table.Rows.Item(i)
            ligneToAdd.Cells(0).Value = ligne.Cells(0).Value
            ligneToAdd.Cells(1).Value = ligne.Cells(1).Value
            ligneToAdd.Cells(2).Value = ligne.Cells(2).Value
        Next

        ' Only with a selected row does the compact table receive the current solution number, a
        ' red highlight on it and the same selection. With no selection it opens unmarked.
        If Me.gri_qualite.SelectedRows.Count > 0 Then
            Me._frmReduit.numeroSolutionEnCours = Me.numeroSolutionEnCours
            Me.colorerLigne(Me.numeroSolutionEnCours, Me._frmReduit.table, Color.Red)
            Me.selectionnerSolution(Me.gri_qualite.SelectedRows(0).Cells(0).Value, Me._frmReduit.table)
            Me.selectionnerSolution(Me.gri_qualite.SelectedRows(0).Cells(0).Value, Me._frmReduit.table)
        End If

        Me.Visible = False
        Me._frmReduit.Show()

    End Sub

    ''' <summary>
    ''' Each change to the analysis options redraws the chart. These handlers do not check _batch,
    ''' so they also run when code changes the checkboxes.
    ''' </summary>
    Private Sub rdb_analyse_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdb_projection.CheckedChanged, rdb_contribution.CheckedChanged
        Me.construireGraphique()
    End Sub

    Private Sub chk_analysexxx_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_analyseETi.CheckedChanged, chk_analyseLmax.CheckedChanged, chk_analyseEUi.CheckedChanged, chk_uniforme.CheckedChanged, chk_analyseCmax.CheckedChanged
        Me.construireGraphique()
    End Sub

    Private Sub chk_affNumero_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_affNumero.CheckedChanged
        Me.construireGraphique()
    End Sub

    ''' <summary>
    ''' At least one of the four criterion checkboxes must be ticked before the ranking is
    ''' recomputed.
    ''' </summary>
    Private Sub btn_rafraichir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_rafraichir.Click

        If Not Me.chk_TSLmax.Checked AndAlso Not Me.chk_TSCmax.Checked AndAlso Not Me.chk_TSETi.Checked AndAlso Not Me.chk_TSEUi.Checked Then
            MsgBox(_oLocal.GetText(CInt(My.Resources.ID_RES), "_#2480", "Veuillez sélectionner au moins un critère à optimiser"), MsgBoxStyle.Exclamation, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0184", "Erreur"))
        Else
            ' Setting _batch during the refresh stops the other guarded handlers from saving the
            ' session while the grids are rebuilt.
            If _batch Then Exit Sub
            _batch = True
            Me.rafraichirClassement()
            _batch = False
        End If

    End Sub

    ''' <summary>
    ''' Maps the quality trackbar positions 0 to 4 to five search levels and updates the title and
    ''' configuration button texts. The localized text falls back to the French default. A value
    ''' outside 0 to 4 matches no Case and leaves the texts unchanged.
    ''' </summary>
    Private Sub trb_qualite_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles trb_qualite.ValueChanged

        Dim qualite As Integer

        If _batch Then Exit Sub
        _batch = True

        'Mise à jour du libellé de la qualité avec les paramètres
        qualite = Me.trb_qualite.Value
        Select Case qualite
            Case 0 : Me.lbl_titreQualite.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2432", "Faible") : Me.btn_configuration.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3250", "Configuration faible …") & " "
            Case 1 : Me.lbl_titreQualite.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2433", "Moyenne") : Me.btn_configuration.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3251", "Configuration moyenne …") & " "
            Case 2 : Me.lbl_titreQualite.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2434", "Intermédiaire") : Me.btn_configuration.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3252", "Configuration intermédiare …") & " "
            Case 3 : Me.lbl_titreQualite.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2435", "Elevée") : Me.btn_configuration.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3253", "Configuration élevée …") & " "
            Case 4 : Me.lbl_titreQualite.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#2436", "Très élevée") : Me.btn_configuration.Text = _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3254", "Configuration très élevée …") & " "
        End Select
        ' Loading must come before saving. Otherwise fm_enregistrerSession would write the
        ' previous level's values, still shown in the expert form, under the sub-chapter of the
        ' new level.
        Me.ajusteParametres()
        Me._frmConfigExpert.majChkAG()
        Me.fm_enregistrerSession()

        _batch = False

    End Sub

    ''' <summary>
    ''' The solution count spinner and its label are enabled only while limiting is checked. The
    ''' choice is saved at once.
    ''' </summary>
    Private Sub chk_limiterSolutions_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_limiterSolutions.CheckedChanged
        If _batch Then Exit Sub
        _batch = True
        If chk_limiterSolutions.Checked Then
            Me.lbl_nombreSolution.Enabled = True
            Me.upd_nombreSolutions.Enabled = True
        Else
            Me.lbl_nombreSolution.Enabled = False
            Me.upd_nombreSolutions.Enabled = False
        End If
        Me.fm_enregistrerSession()
        _batch = False

    End Sub

    ''' <summary>
    ''' The spinner value is saved at once, unless another guarded handler is already running.
    ''' </summary>
    Private Sub upd_nombreSolutions_ValueChanged(sender As Object, e As EventArgs) Handles upd_nombreSolutions.ValueChanged
        If _batch Then Exit Sub
        _batch = True
        Me.fm_enregistrerSession()
        _batch = False

    End Sub

    ''' <summary>
    ''' Writes the session in two groups. The first group holds the common settings, under the
    ''' Commun sub-chapter. The second holds the search settings of the current quality level, under
    ''' the sub-chapter picked from trb_qualite. All search settings are read from the controls of
    ''' _frmConfigExpert, apart from Gestion_AG, which comes from chk_activerAG on this form.
    ''' </summary>
    Public Sub fm_enregistrerSession()

        With _oPlanning.SysRegistre
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.En_Masse, Me.chk_affectation.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.Limitation_Solution, Me.chk_limiterSolutions.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.cmax, Me.trb_Cmax.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.ETI, Me.trb_ETi.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.EUi, Me.trb_EUi.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.Lmax, Me.trb_Lmax.Value)

            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, eSousChapitreSysRegistre_Ordonnancement.Commun, eCleSysRegistre_Ordonnancement_V3.Nb_Solution_Max, Me.upd_nombreSolutions.Value)

            ' QUALITE_RECHERCHE is stored 1-based while the trackbar is 0-based. Trackbar position
            ' 2 is stored as 3.
            .QUALITE_RECHERCHE = Me.trb_qualite.Value + 1
        End With

        'Récupération de la quantité personnalisé
        Dim quantite As eSousChapitreSysRegistre_Ordonnancement
        ' Example: trackbar position 3 gives 4, and 4 selects the Eleve sub-chapter. A value
        ' outside 1 to 5 leaves quantite at its default enum value.
        Select Case Me.trb_qualite.Value + 1
            Case 1 : quantite = eSousChapitreSysRegistre_Ordonnancement.Faible
            Case 2 : quantite = eSousChapitreSysRegistre_Ordonnancement.Moyen
            Case 3 : quantite = eSousChapitreSysRegistre_Ordonnancement.Intermediaire
            Case 4 : quantite = eSousChapitreSysRegistre_Ordonnancement.Eleve
            Case 5 : quantite = eSousChapitreSysRegistre_Ordonnancement.TresEleve
        End Select

        With _oPlanning.SysRegistre
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Gestion_AG, Me.chk_activerAG.Checked)

            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Cmax, Me._frmConfigExpert.chk_Cmax.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_ETi, Me._frmConfigExpert.chk_ETi.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_EUi, Me._frmConfigExpert.chk_EUi.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Lmax, Me._frmConfigExpert.chk_Lmax.Checked)

            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Generation_MAX, Me._frmConfigExpert.upd_genMax.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Generation_Sans_Amelioration, Me._frmConfigExpert.upd_genSansAmel.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Taille_Population, Me._frmConfigExpert.upd_taillePopulation.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Taux_Mutation, Me._frmConfigExpert.upd_mutation.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Grand_Voisinage, Me._frmConfigExpert.chk_grandVoisinage.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Reprise, Me._frmConfigExpert.chk_reprise.Checked)

            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Meme_Solution_Max, Me._frmConfigExpert.upd_nbIterMax.Value)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Sans_Amelioration_MAX, Me._frmConfigExpert.upd_nbIterSansAmelMax.Value)

            ' Nb_Local_Search is always written as -1; no control supplies it.
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Local_Search, -1)

            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Classement_Coefficient_Manuel, Me._frmConfigExpert.chk_choisirCoeff.Checked)
            .Set_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Classement_AG_Manuel, Me._frmConfigExpert.chk_choisirAG.Checked)

        End With

    End Sub

    ''' <summary>
    ''' Does the reverse of the second half of fm_enregistrerSession. It sets QUALITE_RECHERCHE from
    ''' the trackbar, then loads each stored search setting of that level into the expert form.
    ''' Gestion_AG and Reprise are written by fm_enregistrerSession but are not read back here.
    ''' </summary>
    Public Sub ajusteParametres()


        Me._oPlanning.SysRegistre.QUALITE_RECHERCHE = Me.trb_qualite.Value + 1

        Dim quantite As eSousChapitreSysRegistre_Ordonnancement
        Select Case Me._oPlanning.SysRegistre.QUALITE_RECHERCHE
            Case 1 : quantite = eSousChapitreSysRegistre_Ordonnancement.Faible
            Case 2 : quantite = eSousChapitreSysRegistre_Ordonnancement.Moyen
            Case 3 : quantite = eSousChapitreSysRegistre_Ordonnancement.Intermediaire
            Case 4 : quantite = eSousChapitreSysRegistre_Ordonnancement.Eleve
            Case 5 : quantite = eSousChapitreSysRegistre_Ordonnancement.TresEleve
        End Select

        ' The two iteration counts are assigned through Text, and the other counts through Value.
        ' Assigning NumericUpDown.Value outside its Minimum to Maximum range raises
        ' ArgumentOutOfRangeException. The registry values are converted implicitly to the control
        ' types.
        Me._frmConfigExpert.upd_nbIterMax.Text = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Meme_Solution_Max)
        Me._frmConfigExpert.upd_nbIterSansAmelMax.Text = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Iteration_Sans_Amelioration_MAX)
        Me._frmConfigExpert.chk_grandVoisinage.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Grand_Voisinage)

        Me._frmConfigExpert.upd_taillePopulation.Value = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Taille_Population)
        Me._frmConfigExpert.upd_genMax.Value = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Generation_MAX)
        Me._frmConfigExpert.upd_genSansAmel.Value = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Nb_Generation_Sans_Amelioration)
        Me._frmConfigExpert.upd_mutation.Value = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Taux_Mutation)

        Me._frmConfigExpert.chk_Cmax.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Cmax)
        Me._frmConfigExpert.chk_Lmax.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_Lmax)
        Me._frmConfigExpert.chk_ETi.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_ETi)
        Me._frmConfigExpert.chk_EUi.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Selection_EUi)
        Me._frmConfigExpert.chk_choisirCoeff.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Classement_Coefficient_Manuel)
        Me._frmConfigExpert.chk_choisirAG.Checked = Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ordonnancement, quantite, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.Classement_AG_Manuel)

        ' Column 0 of the coefficient grid is hidden each time the parameters are reloaded.
        Me._frmConfigExpert.gri_Coefficient.Columns(0).Visible = False
    End Sub

    ''' <summary>
    ''' Uses the same reload, update and save sequence as the quality trackbar, without the title
    ''' update.
    ''' </summary>
    Private Sub chk_TSCmax_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_TSLmax.CheckedChanged, chk_TSEUi.CheckedChanged, chk_TSETi.CheckedChanged, chk_TSCmax.CheckedChanged
        If _batch Then Exit Sub
        _batch = True
        Me.ajusteParametres()
        Me._frmConfigExpert.majChkAG()
        Me.fm_enregistrerSession()
        _batch = False

    End Sub

    ''' <summary>
    ''' Scroll is raised only by user interaction with the trackbar, so setting Value in code does
    ''' not trigger a save from here.
    ''' </summary>
    Private Sub trb_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trb_Lmax.Scroll, trb_EUi.Scroll, trb_ETi.Scroll, trb_Cmax.Scroll
        If _batch Then Exit Sub
        _batch = True
        Me.ajusteParametres()
        Me.fm_enregistrerSession()
        _batch = False
    End Sub

#End Region

#Region "V3"

    ''' <summary>
    ''' Does nothing unless scheduling succeeded, _param exists, the run has finished and at least
    ''' one solution was produced. This keeps the grids from reading empty results.
    ''' </summary>
    Private Sub rafraichirClassement()

        If Not Me._ordoSucces Then Exit Sub
        If Me._param Is Nothing Then Exit Sub
        If Not Me._param.ordoTermine Then Exit Sub
        If Me._param.nbSolutions <= 0 Then Exit Sub

        ' The current solution is reset to -1 before the grids are rebuilt, so no stale highlight
        ' points into the new order.
        Me.numeroSolutionEnCours = -1
        ' Sorting must come first, because the fill methods read _ordreSolution.
        ' f_remplirTableExpert, for example, indexes _ordreSolution for each row.
        Me.trierSolutions()
        Me.f_remplirTableaux()
        Me.f_remplirTableExpert()
        Me.f_remplirTableQualite()

        ' Each analysis checkbox mirrors its criterion checkbox. A criterion left out of the
        ' ranking is both unchecked and disabled in the analysis.
        Me.chk_analyseCmax.Checked = Me.chk_TSCmax.Checked
        Me.chk_analyseCmax.Enabled = Me.chk_TSCmax.Checked
        Me.chk_analyseLmax.Checked = Me.chk_TSLmax.Checked
        Me.chk_analyseLmax.Enabled = Me.chk_TSLmax.Checked
        Me.chk_analyseETi.Checked = Me.chk_TSETi.Checked
        Me.chk_analyseETi.Enabled = Me.chk_TSETi.Checked
        Me.chk_analyseEUi.Checked = Me.chk_TSEUi.Checked
        Me.chk_analyseEUi.Enabled = Me.chk_TSEUi.Checked
        Me.construireGraphique()

        ' Selects the best-ranked solution and displays it. This needs the quality grid to hold at
        ' least one row after filling.
        Me.gri_qualite.Rows(0).Selected = True
        Me.Action_AfficherSolutionSelectionnee()


    End Sub

    ''' <summary>
    ''' Asks the scheduler for a ranking that uses the user's weights and the quality setting. The
    ''' result is an array of solution numbers in rank order.
    ''' </summary>
    Private Sub trierSolutions()

        ' Integer.MaxValue means no limit on the solutions kept. The spinner's Decimal value is
        ' converted to Integer when limiting is on.
        Dim nombreSolutionsConserve As Integer = Integer.MaxValue

        If Me.chk_limiterSolutions.Checked Then
            nombreSolutionsConserve = Me.upd_nombreSolutions.Value
        End If

        Me._ordreSolution = Me._oOrdo.trierSolutions(Me._alphasUtilisateur, Me._qualite, nombreSolutionsConserve)

    End Sub


    ''' <summary>
    ''' Fills the expert grid in two passes over the displayed solutions. The first pass finds the
    ''' minimum of each criterion: index 0 is Lmax clamped at 0, then Cmax, ETi and EUi. The second
    ''' pass writes one row per solution and colours light green each cell equal to its column
    ''' minimum. Rows of the initial solution also get _couleurInitiale.
    ''' </summary>
    Private Sub f_remplirTableExpert()
        Dim minutes As Integer
        Dim heures As Integer
        Dim numero As Integer
        Dim nbSolutions As Integer
        Dim numSol As Integer
        Dim ligneRes As DataGridViewRow
        Dim dateValid As DateTime
        Dim separateurDecimaleLocal As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim tabMin(3) As Integer
        Dim Color As Drawing.Color
        Dim duree As TimeSpan


        Me.gri_Resultats.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        Me.gri_Resultats.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Empty
        Me.gri_Resultats.Rows.Clear()

        ' Each minimum starts at Integer.MaxValue so that the first solution always replaces it.
        For numero = 0 To 3
            tabMin(numero) = Integer.MaxValue
        Next

        If Me.chk_limiterSolutions.Checked Then
            ' Math.Min of a Decimal and an Integer returns a Decimal, hence the Convert.ToInt32.
            ' The row count never exceeds the number of ranked solutions.
            nbSolutions = Convert.ToInt32(Math.Min(Me.upd_nombreSolutions.Value, Me._ordreSolution.Length))
        Else
            nbSolutions = Me._ordreSolution.Length
        End If

        For numero = 0 To nbSolutions - 1

            numSol = Me._ordreSolution(numero)

            ' A negative Lmax counts as 0, here and again when it is displayed, so the minimum and
            ' the displayed cells use the same values.
            minutes = Math.Max(Me._param.Lmax(numSol), 0)
            If tabMin(0) > minutes Then tabMin(0) = minutes
            heures = Me._param.Cmax(numSol)
            If tabMin(1) > heures Then tabMin(1) = heures
            minutes = Me._param.ETi(numSol)
            If tabMin(2) > minutes Then tabMin(2) = minutes
            heures = Me._param.EUi(numSol)
            If tabMin(3) > heures Then tabMin(3) = heures
        Next

        For numero = 0 To nbSolutions - 1

            numSol = Me._ordreSolution(numero)
            ligneRes = Me.gri_Resultats.Rows(Me.gri_Resultats.Rows.Add())

            Dim i As Integer
            ' i ends at the first position holding numSol. That equals numero unless the same
            ' number appears earlier in the order. Cells 0 and 1 show this rank 1-based.
            For i = 0 To Me._ordreSolution.Length - 1
                If Me._ordreSolution(i) = numSol Then Exit For
            Next

            ligneRes.Cells(1).Value = i + 1
            ligneRes.Cells(0).Value = i + 1
            heures = 0
            minutes = Math.Max(Me._param.Lmax(numSol), 0)
            ' Only a positive delay is split into hours and minutes; zero stays 0 hours 0 minutes.
            If minutes > 0 Then
                heures = minutes \ 60
                minutes = minutes - heures * 60
            End If

            If Math.Max(Me._param.Lmax(numSol), 0) = tabMin(0) Then
                ligneRes.Cells("exp_Lmax").Style.BackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_Lmax").Style.ForeColor = Drawing.Color.Black
                ligneRes.Cells("exp_Lmax").Style.SelectionBackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_Lmax").Style.SelectionForeColor = Drawing.Color.Black
            End If
            duree = New TimeSpan(heures, minutes, 0)

            ' Builds a pseudo-decimal hours.minutes value with the current culture's decimal
            ' separator, so Double.Parse accepts it. Example: 135 minutes gives 2 hours and 15
            ' minutes, shown as 2.15, not 2.25.
            ligneRes.Cells("exp_Lmax").Value = Double.Parse(heures.ToString("00") & separateurDecimaleLocal & minutes.ToString("00"))

            heures = Me._param.Cmax(numSol)

            ' The scheduler converts the integer Cmax to a date. Formatting with "g" keeps the
            ' short date and short time, and the implicit conversion back to DateTime drops the
            ' seconds.
            dateValid = VB.Format(Me._oOrdo.f_OrdoFlexibleInteger2Date(heures), "g")


            ligneRes.Cells("exp_Cmax").Value = dateValid

            If heures = tabMin(1) Then
                ligneRes.Cells("exp_Cmax").Style.BackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_Cmax").Style.ForeColor = Drawing.Color.Black
                ligneRes.Cells("exp_Cmax").Style.SelectionBackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_Cmax").Style.SelectionForeColor = Drawing.Color.Black
            End If

            ' Uses the same hours.minutes encoding as Lmax but without the clamp to zero. Example:
            ' 90 minutes becomes 1.30.
            minutes = Me._param.ETi(numSol)
            heures = minutes \ 60
            minutes = minutes - heures * 60
            ligneRes.Cells("exp_ETi").Value = Double.Parse(heures.ToString("00") & separateurDecimaleLocal & minutes.ToString("00"))

            If Me._param.ETi(numSol) = tabMin(2) Then
                ligneRes.Cells("exp_ETi").Style.BackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_ETi").Style.ForeColor = Drawing.Color.Black
                ligneRes.Cells("exp_ETi").Style.SelectionBackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_ETi").Style.SelectionForeColor = Drawing.Color.Black
            End If

            ' EUi is shown as its raw integer value.
            heures = Me._param.EUi(numSol)
            ligneRes.Cells("exp_EUi").Value = heures

            If heures = tabMin(3) Then
                ligneRes.Cells("exp_EUi").Style.BackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_EUi").Style.ForeColor = Drawing.Color.Black
                ligneRes.Cells("exp_EUi").Style.SelectionBackColor = Drawing.Color.LightGreen
                ligneRes.Cells("exp_EUi").Style.SelectionForeColor = Drawing.Color.Black
            End If

            ' For the initial solution, cells 0 to 5 are recoloured, with heures reused as the
            ' column index. A cell that is not already green gets the _couleurInitiale background.
            ' A green cell keeps its background and uses _couleurInitiale for its text, so both
            ' marks stay visible.
            If Me._oOrdo.isSolutionInitiale(numSol) Then
                For heures = 0 To 5
                    If ligneRes.Cells(heures).Style.BackColor <> Drawing.Color.LightGreen Then
                        ligneRes.Cells(heures).Style.BackColor = Me._couleurInitiale
                        ligneRes.Cells(heures).Style.SelectionForeColor = Drawing.Color.Black
                    Else
                        ligneRes.Cells(heures).Style.ForeColor = Me._couleurInitiale
                        ligneRes.Cells(heures).Style.SelectionForeColor = Me._couleurInitiale
                    End If
                Next
            End If
        Next

    End Sub

#End Region

#End Region

End Class
