' Configures the scheduling dialog, runs the scheduling engine and shows the solution chosen in
' the result grids. Formulaire_Configurer fills the two chart axis lists. It also loads the
' quality level, criterion weights and options from the system registry into the controls and into
' _alphasUtilisateur. Action_Ordonnancer builds the engine parameters from registry coefficients
' and expert form controls, starts a worker thread and blocks the UI thread on two wait handles.
' It then runs the engine and refreshes ranking, chart and displayed solution. _invalide, raised
' by setInvalide, decides whether closing commits or cancels the history group.
Imports CalreVo.Kernel
Imports DirectPlanning.WinLayer.FrmOrdonnancement
Imports DirectPlanning.AppLayer
Imports System.Threading

Partial Public Class frmOrdonnancementV3
    Inherits System.Windows.Forms.Form

    ' Coefficients utilisés pour le calcul des critères


    ' le formulaire doit être lancé en mode dialog !!!!
    Public Function Formulaire_Configurer() As Boolean

        Dim err As Boolean = False
        Dim old As Integer() = {-1, -1, -1, -1, -1, -1}


        ' Registers this instance as the shared default instance; FormClosing releases it through
        ' UnloadDefInstance.
        FrmOrdonnancementV3.s_DefInstance = Me
        err = False

        ' Creation d'un formulaire de configuration reduit en cours de lancement
        _frmReduit = Nothing

        ' Stays hidden until a successful run in Action_Ordonnancer makes it visible.
        lbl_graphHisto.Visible = False

        ' Both lists are cleared first so that configuring the form again does not duplicate the
        ' items.
        cbo_axeX.Items.Clear()
        cbo_axeY.Items.Clear()

        ' The item order fixes the criterion index: 0 late order count, 1 sum of delays, 2 largest
        ' delay, 3 end date of the last task. Both axes use the same order, so an index means the
        ' same criterion on either axis.
        cbo_axeX.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard"))
        cbo_axeX.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards"))
        cbo_axeX.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard"))
        cbo_axeX.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche"))

        cbo_axeX.SelectedIndex = 0 'nombre d'OF

        cbo_axeY.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard"))
        cbo_axeY.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1002", "Somme des retards"))
        cbo_axeY.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#0999", "Plus grand retard"))
        cbo_axeY.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche"))

        cbo_axeY.SelectedIndex = 3 'date de la dernière tâche

        ' Records which index holds the end date item, the same index the Y axis selects by
        ' default.
        _index_item_date_fin = 3

        'MODIFICATION : on ne lie plus l'IHM au registre. le bouton 'enregistrer session' doit être utilisé pour sauvegarder 
        trb_qualite.Value = _oPlanning.SysRegistre.QUALITE_RECHERCHE - 1

        ' A TrackBar rejects values outside its Minimum..Maximum, so a registry value out of range
        ' raises ArgumentOutOfRangeException here.
        trb_Cmax.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.CMAX)
        trb_Lmax.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.LMAX)
        trb_ETi.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.ETI)
        trb_EUi.Value = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.EUI)

        ' The stored value is converted to Boolean, so any nonzero value checks the box.
        chk_limiterSolutions.Checked = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.TAILLE_LISTE)
        Dim nbSolution As Integer = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.NOMBRE_SOLUTIONS)
        ' Zero is treated as unset: a stored 0 shows 10 solutions, while a stored 25 shows 25.
        If nbSolution = 0 Then
            nbSolution = 10
        End If
        upd_nombreSolutions.Value = nbSolution

        ' Read from the V3_Niveau_Recherche sub-chapter, unlike the other options, which live
        ' under V3.
        chk_activerAG.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3_Niveau_Recherche, eCleSysRegistre_Ordonnancement_V3_Niveau_Recherche.METHODE_DIVERSIFICATION_ACTIVE))
        chk_affectation.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.AFFECTATION_FLEXIBLE))

        ' The order here is Lmax, Cmax, ETi, EUi, unlike ts_alphas in Action_Ordonnancer, which
        ' starts with Cmax; keep each order where it is used.
        _alphasUtilisateur(0) = CDbl(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.LMAX))
        _alphasUtilisateur(1) = CDbl(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.CMAX))
        _alphasUtilisateur(2) = CDbl(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.ETI))
        _alphasUtilisateur(3) = CDbl(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.ORDONNANCEMENT, eSousChapitreSysRegistre_Ordonnancement.V3, eCleSysRegistre_Ordonnancement_V3.EUI))

        ' _batch is True only between a successful run and the end of Action_Ordonnancer. The
        ' quality handler is called directly with Nothing sender and arguments so that the loaded
        ' level is applied, so it must not dereference them.
        _batch = False
        trb_qualite_ValueChanged(Nothing, Nothing)

        pan_graphique.Location = New Point(26, 6)
        ' The chart panel takes over the space of the configuration panel by gaining its width.
        pan_graphique.Width += pan_configurationGraphique.Width

        Return err

    End Function

    Private Sub frmOrdonnancementV3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        ' The reduced form is optional, so it is closed only if one exists.
        If Not _frmReduit Is Nothing Then
            _frmReduit.Close()
        End If

        ' The expert form is used by every run, so it is released only when this form closes.
        _frmConfigExpert.Close()
        _frmConfigExpert.Dispose()
        _frmConfigExpert = Nothing

        ' Valid results keep the changes as one history group and refresh the quick menu;
        ' invalidated results roll the whole group back.
        If Not _invalide Then
            _oPlanning.Historique.Valider_Groupe()
            frmMain.Configuration_Menu_Rapide()

        Else
            _oPlanning.Historique.Annuler_Groupe()
        End If

        UnloadDefInstance()
        frmMain.MDI_Gantt_Aide_Planification()

    End Sub

    Private Function construireMessageErreur(ByRef p_ex As obvalio.vsordo3.cla_ordoException) As String

        ' Kept when the code matches none of the known engine codes.
        Dim msg As String = "Unknow error"

        If p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_DEPASSEMENT_DE_CAPACITE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#0581", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -2 (dépassement de capacité), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_MACHINE_DEJA_REFERENCE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#0582", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -3 (ressource déjà référencée), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_MACHINE_INCONNUE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#0583", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -4 (ressource non référencée), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_OPERATION_INCONNUE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#0585", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -6 (opération non référencée), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_CYCLE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#0586", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -7 (gestion des cycles impossible), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_ELEMENT_INCONNU Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#2470", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -9 (élément technique non référencé), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_ELEMENT_DEJA_REFERENCE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#2471", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, code erreur -9 (élément technique déjà référencé), veuillez contacter votre administrateur.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_INFAISABILITE_DETECTEE Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#0588", "La présence d'opérations verrouillées a rendu impossible la génération d'un ordonnancement.")
        ElseIf p_ex.code = obvalio.vsordo3.cla_ordoException.ERR_CRITIQUE_COHERENCE_ALGO Then
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#2472", "La procédure d'ordonnancement n'a pas pu s'exécuter correctement, erreur critique, veuillez contacter votre administrateur.")
        End If

        ' Appended only for a positive task id. For example, code_ope 42 adds the task line with
        ' %1 replaced by 42.
        If p_ex.code_ope > 0 Then
            msg &= _oLocal.GetText(My.Resources.ID_RES, "_#3286", "%/Identifiant de la tâche en cause : %1 ", p_ex.code_ope)

        End If

        ' Appended only when a resource id is present; both the task and resource lines may follow
        ' the base message.
        If Not String.IsNullOrEmpty(p_ex.code_machine) Then
            msg &= _oLocal.GetText(My.Resources.ID_RES, "_#3287", "%/Identifiant de la ressource en cause : %1 ", p_ex.code_machine)

        End If

        construireMessageErreur = msg

    End Function

    Public Sub setInvalide()
        ' While the flag is set, Action_AfficherSolutionSelectionnee does nothing, the invalid
        ' label is shown and the next run discards _param and _oOrdo.
        _invalide = True
        lbl_invalide.Visible = True
        ' Dropping the engine forces Action_Ordonnancer to build a new one.
        _oOrdo = Nothing
    End Sub

    Public Sub Action_AfficherSolutionSelectionnee()

        Dim ordo_success As Boolean
        Dim col As Color
        ' TopMost is raised during display and reset at the end, whichever branch runs.
        Me.TopMost = True
        Me.BringToFront()
        ' Requires valid results and a selected row in the quality grid; otherwise only the window
        ' order changes.
        If Not _invalide AndAlso gri_qualite.SelectedRows.Count > 0 Then

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            ' Right alignment mode is switched off before display, as in Action_Ordonnancer, and
            ' the planning menu is rebuilt to match.
            _oPlanning.SysRegistre.Mode_Calage_Droite = False
            _oPlanning.CalageDroite = 0
            _oMain.Configuration_Menu_Planification()

            ' The first cell holds the 1-based solution number. _ordreSolution maps it to the
            ' engine's solution, so a row showing 3 displays _ordreSolution(2).
            Dim numeroSolution As Integer = gri_qualite.SelectedRows(0).Cells.Item(0).Value

            ordo_success = _oOrdo.afficherSolution(_ordreSolution(numeroSolution - 1))
            If ordo_success Then
                ' The Gantt view refreshes modified tasks only when the engine reports success.
                _oMain.MDI_Mettre_A_Jour_Taches_Modifiees()
            End If

            ' Restores the previous row's colour before highlighting the new one: white if it is
            ' the initial solution, black otherwise.
            If CInt(numeroSolutionEnCours) >= 0 Then
                If _oOrdo.isSolutionInitiale(_ordreSolution(numeroSolutionEnCours - 1)) Then
                    col = Color.White
                Else
                    col = Color.Black
                End If
                colorerLigne(numeroSolutionEnCours, gri_qualite, col)
                colorerLigne(numeroSolutionEnCours, gri_resultatCmax, col)
                colorerLigne(numeroSolutionEnCours, gri_resultatLmax, col)
                colorerLigne(numeroSolutionEnCours, gri_resultatETi, col)
                colorerLigne(numeroSolutionEnCours, gri_resultatEUi, col)
                colorerLigne(numeroSolutionEnCours, gri_Resultats, col)
                If Not _frmReduit Is Nothing Then
                    colorerLigne(numeroSolutionEnCours, _frmReduit.table, Color.Black)
                End If
            End If

            'coloration de la bonne tâche
            numeroSolutionEnCours = numeroSolution
            ' The new row is marked red in all six grids and in the reduced form's table when that
            ' form exists.
            colorerLigne(numeroSolution, gri_qualite, Color.Red)
            colorerLigne(numeroSolution, gri_resultatCmax, Color.Red)
            colorerLigne(numeroSolution, gri_resultatLmax, Color.Red)
            colorerLigne(numeroSolution, gri_resultatETi, Color.Red)
            colorerLigne(numeroSolution, gri_resultatEUi, Color.Red)
            colorerLigne(numeroSolution, gri_Resultats, Color.Red)
            If Not _frmReduit Is Nothing Then
                colorerLigne(numeroSolutionEnCours, _frmReduit.table, Color.Red)
            End If

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        End If

        Me.TopMost = False
        Me.BringToFront()

    End Sub

    Private Sub Action_Ordonnancer()

        Dim t1 As DateTime
        Dim t2 As DateTime
        Dim t As Thread
        Dim msg As String
        Dim reponse As MsgBoxResult


        ' Reset first so that an early exit or a failure leaves no stale success flag.
        _ordoSucces = False

        Me.TopMost = True
        Me.Refresh()

        'sera à enlever si on garde le multi thread
        _oPlanning.Statut = eStatutPlanning.OPERATOIRE_HORS_LIGNE

        ' on effectue les controles d'usage, en fonction de la regle de planif, si demandé
        If _oPlanning.SysRegistre.Mode_Calage_Droite Then
            ' Right alignment cannot be combined with scheduling. Answering No aborts with TopMost
            ' reset, while Yes turns the mode off for this planning and rebuilds the menu.
            msg = _oLocal.GetText(My.Resources.ID_RES, "_#2473", "Le mode 'Calage à droite' n'est pas compatible avec l'ordonnancement.")
            msg = msg & Environment.NewLine & _oLocal.GetText(My.Resources.ID_RES, "_#2474", "Voulez-vous désactiver le mode 'Calage à droite' et lancer l'ordonnancement ?")

            reponse = MsgBox(msg, MsgBoxStyle.YesNo)

            If reponse = MsgBoxResult.No Then

                Me.TopMost = False
                Exit Sub
            End If

            ' l'application va se comporter comme si le calcul à droite était désactivé
            ' modifs dans le registre client, puis changement du menu
            _oPlanning.CalageDroite = 0 ' plus de calage à droite pour ce planning en cours !
            _oPlanning.SysRegistre.Mode_Calage_Droite = False
            _oMain.Configuration_Menu_Planification()
        End If

        ' Only current rows count, so deleted tasks are ignored; an empty planning shows an error
        ' and aborts.
        If (CType(_oPlanning.dsTache.TACHE, DataTable).Select("", "", DataViewRowState.CurrentRows).Length = 0) Then
            msg = (_oLocal.GetText(My.Resources.ID_RES, "_#2475", "Il n'y a aucune tâche dans le planning, l'ordonnancement ne sera pas lancé."))
            MessageBox.Show(msg, (_oLocal.GetText(My.Resources.ID_RES, "_#2476", "Ordonnancement")), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.TopMost = False
            Exit Sub
        End If

        'si l'ihm était invalide à cause de changements faits sur le planning, on vide l'interface et la dll appelée.
        If _invalide Then
            ' Invalidated results discard both the parameters and the engine, so both are rebuilt
            ' below.
            _param = Nothing
            _oOrdo = Nothing

        End If

        ' init
        If _param Is Nothing Then
            _param = New obvalio.vsordo3.cla_interface
        End If

        ' The launch and criterion counts are set between init and allocation. critereActif and
        ' ts_alphas, written afterwards, are indexed up to them: one launch per coefficient set of
        ' the current quality level, four criteria.
        _param.init()
        Dim collectionCoeffOrdoV3 As COL_COEFF_ORDO_V3 = _oPlanning.SysRegistre.Get_Tous_Coefficient_Ordo_V3(_oPlanning.SysRegistre.QUALITE_RECHERCHE)
        _param.ts_nbLaunch = collectionCoeffOrdoV3.Count
        _param.ts_nbCriteres = 4
        _param.allocation()

        Dim i As Integer
        Dim coeffOrdoV3 As COEFF_ORDO_V3

        ' All four criteria are always enabled; only their weights differ between launches.
        _param.critereActif(0) = True
        _param.critereActif(1) = True
        _param.critereActif(2) = True
        _param.critereActif(3) = True

        ' de maniere temporaire ?
        _param.ts_nbIterMax = Integer.Parse(Me._frmConfigExpert.upd_nbIterMax.Text)
        ' Integer.Parse on the expert form's text throws FormatException for non-numeric text,
        ' before the thread starts and outside the Try.
        _param.ts_nbIterSansAmelMax = Integer.Parse(Me._frmConfigExpert.upd_nbIterSansAmelMax.Text)
        _param.ts_tailleListe = -1

        ' à enlever si on garde le multi-thread
        _param.activerFlexible = Me.chk_affectation.Checked
        _param.activerAg = Me.chk_activerAG.Checked

        i = 0
        For Each coeffOrdoV3 In collectionCoeffOrdoV3
            ' Each launch i gets weights in the order Cmax, Lmax, ETi, EUi. For example, three
            ' coefficient sets fill launches 0 to 2.
            _param.ts_alphas(i)(0) = Convert.ToDouble(coeffOrdoV3.COEFF_CMAX)
            _param.ts_alphas(i)(1) = Convert.ToDouble(coeffOrdoV3.COEFF_LMAX)
            _param.ts_alphas(i)(2) = Convert.ToDouble(coeffOrdoV3.COEFF_ETI)
            _param.ts_alphas(i)(3) = Convert.ToDouble(coeffOrdoV3.COEFF_EUI)
            i += 1
        Next

        _param.ts_grandVoisinage = _frmConfigExpert.chk_grandVoisinage.Checked
        _param.ts_modeReprise = _frmConfigExpert.chk_reprise.Checked
        _param.ts_gdVoisinageCondition = 0

        ' NumericUpDown values are Decimal and are rounded to Int32 by Convert.ToInt32.
        _param.ag_N = Convert.ToInt32(_frmConfigExpert.upd_taillePopulation.Value)
        _param.ag_nbGenMax = Convert.ToInt32(_frmConfigExpert.upd_genMax.Value)
        _param.ag_nbGenSansAmelMax = Convert.ToInt32(_frmConfigExpert.upd_genSansAmel.Value)
        _param.ag_probaMutation = Convert.ToInt32(_frmConfigExpert.upd_mutation.Value)

        _param.miseAjourGraphique = False

        _threadPrincipal = System.Threading.Thread.CurrentThread

        '0-> thread principal sera reveillé par le BP
        '1-> thread principal sera reveillé par la fin du thread secondaire (par exception, reset..)
        If _eventHandle(0) IsNot Nothing Then _eventHandle(0).Close()
        ' Handles from a previous run are closed and replaced with unsignalled auto-reset handles,
        ' so no earlier signal can release the wait below.
        If _eventHandle(1) IsNot Nothing Then _eventHandle(1).Close()
        _eventHandle(0) = New EventWaitHandle(False, EventResetMode.AutoReset)
        _eventHandle(1) = New EventWaitHandle(False, EventResetMode.AutoReset)

        If _oOrdo Is Nothing Then
            ' The engine is reused across runs until it is invalidated or an error drops it.
            _oOrdo = New AppLayer.claAppOrdonnancement(_oBag, _oPlanning)
        End If


        ' A new progress form is created on each run and placed over this form.
        _frmBP = New frmOrdonnancementBPv3(_oBag, _oPlanning)
        _frmBP.Location = Me.Location

        ' The UI thread blocks in WaitAny until either handle is signalled, and no messages are
        ' pumped during the wait.
        t = New System.Threading.Thread(AddressOf ThreadProc)
        t.Start()

        Me.SendToBack()

        'attente de fin de traitement ou de la validation de deux objets BP.
        System.Threading.WaitHandle.WaitAny(_eventHandle)

        Try

            t1 = DateTime.Now
            ' The elapsed time shown later is measured from this call on the UI thread.
            _ordoSucces = _oOrdo.ordonnancer(_param, chk_activerAG.Checked)

            If _ordoSucces Then

                btn_voirSolution.Enabled = True
                btn_voirSolution2.Enabled = True
                _batch = True

                ' When diversification fails, the results still come from the tabu search, and the
                ' option is unchecked for the next launches.
                If _param.ag_echec = True Then

                    msg = _oLocal.GetText(My.Resources.ID_RES, "_#2477", "La méthode de diversification est en échec sur ce planning.%/Elle est automatiquement désactivée pour les lancements futurs.")
                    msg &= Environment.NewLine + _oLocal.GetText(My.Resources.ID_RES, "_#2478", "Les solutions proposées sont celles trouvées par la recherche Tabou.") + Environment.NewLine
                    MsgBox(msg, MsgBoxStyle.Information)

                    chk_activerAG.Checked = False
                Else
                    If (_param.arretDemande = True) Then
                        Me.TopMost = False
                    End If
                End If

                ' Marks results valid so that closing commits the history group.
                _invalide = False

                ' Ranking and chart are rebuilt before the selected solution is displayed at the
                ' end of this branch.
                rafraichirClassement()

                construireGraphique()

                Me.Tab_Resultats.SelectTab(0)

                t2 = DateTime.Now
                ' Formatted as minutes:seconds from the floor of total minutes and the Seconds
                ' part. For example, 125 s gives 02:05; runs of 100 minutes or more show more
                ' digits.
                lbl_temps.Text = System.Math.Floor(t2.Subtract(t1).TotalMinutes).ToString("00") + ":" + (t2.Subtract(t1).Seconds).ToString("00")

                lbl_graphHisto.Visible = True
                Me.BringToFront()

                Me.Action_AfficherSolutionSelectionnee()

            Else
                ' On every failure path ordoTermine is set and the UI thread waits on the handles
                ' again before reporting the error.
                _param.ordoTermine = True
                System.Threading.WaitHandle.WaitAny(_eventHandle)
                MsgBox(_oLocal.GetText(My.Resources.ID_RES, "_#2479", "Internal error : %1", _oOrdo.Last_Error), vbOKOnly)

            End If

        Catch ex As obvalio.vsordo3.cla_ordoException

            _param.ordoTermine = True
            System.Threading.WaitHandle.WaitAny(_eventHandle)

            If ex.InnerException IsNot Nothing Then
                ' The inner exception is converted to claException for the error form.
                Dim ex_ As claException = ex.InnerException
                frmErreurSimple.afficherErreur(ex_, _oLocal.GetText(My.Resources.ID_RES, "_#1064", "Ordonnancement"))
            Else
                frmErreurSimple.afficherErreur(New claException(construireMessageErreur(ex)), _oLocal.GetText(My.Resources.ID_RES, "_#1064", "Ordonnancement"))
            End If

            ' The engine is dropped so that the next run starts from a new instance.
            _oOrdo = Nothing

        Catch ex As Exception

            _param.ordoTermine = True
            System.Threading.WaitHandle.WaitAny(_eventHandle)

            frmErreurSimple.afficherErreur(New claException(ex.Message), _oLocal.GetText(My.Resources.ID_RES, "_#1064", "Ordonnancement"))

            ' reinitialisation de l'objet oOrdo.
            _oOrdo = Nothing

        End Try

        ' Runs after every outcome: ts_termine is set, the window order is reset, _batch is
        ' cleared and the planning status returns to NORMAL.
        _param.ts_termine = True
        Me.TopMost = False
        Me.BringToFront()

        _batch = False
        _oPlanning.Statut = eStatutPlanning.NORMAL

    End Sub

    Private Sub Action_Valeurs_Par_Defaut()

        Dim i As Integer

        Me.SuspendLayout()

        ' The five quality levels 1 to 5 map to trackbar positions 0 to 4. For example, i = 2
        ' restores level 3 and saves it with the trackbar at 2.
        For i = 0 To 4

            _frmConfigExpert.Action_RestoreParametres(i + 1)
            Action_Coefficient_Par_Defaut(i + 1)
            ' ajout manuel ici. se produit sur le changement du trackbar
            Me.trb_qualite.Value = i
            ' The trackbar is set before saving, so each session is stored under the level just
            ' restored.
            fm_enregistrerSession()

        Next

        ' Default weights are applied once, after every level has been saved.
        Me.trb_EUi.Value = 15
        Me.trb_ETi.Value = 10
        Me.trb_Lmax.Value = 10
        Me.trb_Cmax.Value = 5

        Me.chk_activerAG.Checked = True

        Me.chk_affectation.Checked = False

        Me.ResumeLayout()

        ' The loop left the trackbar at 4, so moving it to 0 changes the value and returns the
        ' form to the first level.
        Me.trb_qualite.Value = 0

    End Sub

End Class
