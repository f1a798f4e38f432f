Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Progress window for a scheduling run. A background thread polls v_param every 500 ms and passes
''' each screen update to the UI thread through Invoke. Before the form is shown, the caller must
''' set v_param, v_eventHandle (two handles, indexes 0 and 1) and Ordo, and call
''' Formulaire_Configurer.
''' </summary>
Public Class frmOrdonnancementBPv3

#Region "ATTRIBUTS"

#Region "UI"

    ''' <summary>
    ''' Graphique des tendance 
    ''' </summary>
    ''' <remarks></remarks>
    Public _oChart As CtlChart = Nothing

#End Region

#Region "GENERAUX"

    Private _oLocal As ClaLocalisation
    Private _oBag As claBag
	Private _oPlanning As AppLayer.ClaAppPlanning

    ''' <summary>
    ''' Objet formulaire du menu principal
    ''' </summary>
    ''' <remarks></remarks>
    Private _oMain As frmMain

    ''' <summary>
    ''' Objet permettant de récupérer les paramètres de l'algo
    ''' </summary>
    ''' <remarks></remarks>
    Public v_param As obvalio.vsordo3.cla_interface

    ''' <summary>
    ''' Thread principal
    ''' </summary>
    ''' <remarks></remarks>
    Public v_threadPrincipal As System.Threading.Thread

    ''' <summary>
    ''' Evènement de rafraichissement de l'affichage
    ''' </summary>
    ''' <remarks></remarks>
    Public v_eventHandle() As System.Threading.EventWaitHandle

    ''' <summary>
    ''' Date de début de l'ordonnancement
    ''' </summary>
    ''' <remarks></remarks>
    Public v_debut As DateTime

    ''' <summary>
    ''' Maximum actuel du graphique
    ''' </summary>
    ''' <remarks></remarks>
    Private v_UB(1) As Double ' 0 : nbSolution - 1 : Cmax

    ''' <summary>
    ''' Minimum actuel du graphique
    ''' </summary>
    ''' <remarks></remarks>
    Private v_LB(1) As Double ' 0 : nbSolution - 1 : Cmax

    ''' <summary>
    ''' Periode de rafraichissement des informations en secondes
    ''' </summary>
    ''' <remarks></remarks>
    Private v_periodeRafraichissement As Integer = 5

    ''' <summary>
    ''' Delegue d'initialisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private v_majDelegateInit As delegateMiseaJour

    ''' <summary>
    ''' Delegue permettant la modification du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private v_majDelegateBoucle As delegateMiseaJour

    ''' <summary>
    ''' delegue permettant le rafraichissement final statique
    ''' </summary>
    ''' <remarks></remarks>
    Private v_majDelegateFinal As delegateMiseaJour

    ''' <summary>
    ''' Date de la derniere mise a jour du formulaire avec redimensionnement des axes des ordonnees de la courbe
    ''' </summary>
    ''' <remarks></remarks>
    Private v_DateLastRedim As DateTime

    ''' <summary>
    ''' Date de la derniere mise a jour du formulaire avec rafraichissement de la courbe
    ''' </summary>
    ''' <remarks></remarks>
    Private v_DateLastRefresh As DateTime

    ''' <summary>
    ''' objet d'ordonnancement
    ''' </summary>
    ''' <remarks></remarks>
    Private _oOrdo As claAppOrdonnancement

    ''' <summary>
    ''' Indique si la formulaire a été fermé manuellement
    ''' </summary>
    ''' <remarks></remarks>
    Private _formulaireFerme As Boolean

    ''' <summary>
    ''' Conteneur des textes (messages d'erreurs)
    ''' </summary>
    ''' <remarks></remarks>
    Private _tabTextLoc As New Dictionary(Of String, String)

    ''' <summary>
    ''' Ordo converts each solution's Cmax into a date when the chart is built, so it must be set
    ''' before the first chart refresh.
    ''' </summary>
    Public Property Ordo() As claAppOrdonnancement
        Get
            Return _oOrdo
        End Get
        Set(ByVal value As claAppOrdonnancement)
            _oOrdo = value
        End Set
    End Property
#End Region

#End Region

#Region "CycleVieForm"
    ''' <summary>
    ''' p_bag is read straight away for its Local object, so it cannot be Nothing.
    ''' </summary>
    Public Sub New(ByRef p_bag As claBag, ByRef p_planning As AppLayer.ClaAppPlanning)
        MyBase.New()

        _oBag = p_bag
        _oLocal = _oBag.Local
		_oPlanning = p_planning

        _formulaireFerme = False

        InitializeComponent()

        ' grouper et dimensionner les objets du formulaire
        Formulaire_Grouper_Controles()

        ' localiser les champs du formulaire
        Formulaire_Localiser()

    End Sub

    Private Sub Formulaire_Grouper_Controles()

    End Sub


    ''' <summary>
    ''' Effectue la localisation du formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()

        ' attribuer le texte localisé
        gpr_rafraichissement.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2395", "Rafraichissement")
        lbl_progressionGenerale.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2817", "Progression générale")
        lbl_chargement.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2396", "Chargement")
        btn_arret.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2818", "Passer à la phase suivante")
        btn_fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2397", "Interrompre")
        lbl_TS.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2398", "Recherche Tabou")
        lbl_AG.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2414", "Algorithme Génétique")
        lbl_nbSousPb.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2399", "sous-pb")
        lbl_numLaunch.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2400", "numero de lancement")
        lbl_phase.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2401", "Phase en cours") & " : "
        lbl_nbOpe.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2819", "Nombre de tâches") & " : "
        Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2402", "Ordonnancement en cours")

        'Chargement des autres textes dans la collection
        _tabTextLoc.Add("_#2403", _oBag.Local.GetText(My.Resources.ID_RES, "_#2403", "Estimation du nombre d'ordonnancements possibles"))
        _tabTextLoc.Add("_#2820", _oBag.Local.GetText(My.Resources.ID_RES, "_#2820", "Nombre de solutions évaluées"))
        _tabTextLoc.Add("_#2404", _oBag.Local.GetText(My.Resources.ID_RES, "_#2404", "Progression phase courante : Recherche Tabou"))
        _tabTextLoc.Add("_#2821", _oBag.Local.GetText(My.Resources.ID_RES, "_#2821", ", Sous-problème en cours : "))
        _tabTextLoc.Add("_#2822", _oBag.Local.GetText(My.Resources.ID_RES, "_#2822", "Progression phase courante : Algorithme Génétique"))
        _tabTextLoc.Add("_#2405", _oBag.Local.GetText(My.Resources.ID_RES, "_#2405", "Erreur d'ordonnancement"))
        _tabTextLoc.Add("_#0684", _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer"))
        _tabTextLoc.Add("_#2824", _oBag.Local.GetText(My.Resources.ID_RES, "_#2824", "Internal error %/ Mise à jour barre"))
        _tabTextLoc.Add("_#2406", _oBag.Local.GetText(My.Resources.ID_RES, "_#2406", "Histogramme des solutions"))
        _tabTextLoc.Add("_#2825", _oBag.Local.GetText(My.Resources.ID_RES, "_#2825", " du Sous-problème : "))
        _tabTextLoc.Add("_#2847", _oBag.Local.GetText(My.Resources.ID_RES, "_#2847", "N° de solution"))
        _tabTextLoc.Add("_#1003", _oBag.Local.GetText(My.Resources.ID_RES, "_#1003", "Nombre d'OF en retard"))
        _tabTextLoc.Add("_#1000", _oBag.Local.GetText(My.Resources.ID_RES, "_#1000", "Date de fin de la dernière tâche"))
        _tabTextLoc.Add("_#2407", _oBag.Local.GetText(My.Resources.ID_RES, "_#2407", "Annulation en cours…"))

    End Sub

    ''' <summary>
    ''' Configure les différents objets du formulaire pour le bon affichage du formulaire lors de l'appel
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Formulaire_Configurer() As Boolean
        ' Elapsed time is measured from this call, not from when the form loads.
        v_debut = Now

        ' Création du delegue
        v_majDelegateInit = AddressOf fa_miseAjourInit
        ' The update thread invokes these delegates, so this method must run before Load starts
        ' that thread.
        v_majDelegateBoucle = AddressOf fa_miseAjourBoucle
        v_majDelegateFinal = AddressOf fa_miseAjourFinalisation

        Return True
    End Function

    Private Sub frmOrdonnancementBPv3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The polling thread is started before handle 0 is signalled, and it invokes back onto
        ' this form.
        Dim threadMAJ As New System.Threading.Thread(AddressOf fa_miseAjour)
        threadMAJ.Start()
        v_eventHandle(0).Set()
    End Sub

    Private Sub frmOrdonnancementBPv3_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

    End Sub

    Private Sub frmOrdonnancementBPv3_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing asks the algorithm to stop and sets the flag that ends the polling loop. This
        ' also runs when the final update closes the form after a normal end.
        v_eventHandle(1).Set()
        v_param.arretDemande = True
        _formulaireFerme = True
    End Sub

#End Region


#Region "MISE A JOUR FORMULAIRE"
    ''' <summary>
    ''' Permet la modification de la form "UiOrdonnancer"
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fa_miseAjourInit()
        Dim ts_nbIterMax, ts_nbIterCourant As Integer

        ' Controle d'erreur pour ne pas faire crasher le thread principal
        Dim THSError As Boolean = False

        'On initialise les valeurs par défaut. 
        ts_nbIterMax = v_param.ts_nbIterSansAmelCourant
        ts_nbIterCourant = 0

        'Initialisation des valeurs minimales du diagramme lineaire
        fa_InitMinMax()
        Try
            'Avancement général
            pgb_a.Maximum = v_param.ts_nbLaunch

            'Affichage en bleu du chargement des données en début d'ordonnancement
            pic_chargementBleu.Visible = True

            'On n'affiche pas le numéro du sous-problème si l'on a pas plus d'un sous-problème
            If v_param.nbSousPb = 1 Then lbl_nbSousPb.Visible = False

        Catch ex As Exception

        End Try

        'Les dates sont initialisées
        v_DateLastRedim = DateTime.Now
        v_DateLastRefresh = DateTime.Now

    End Sub

    ''' <summary>
    ''' Mise à jour des informations affichées par le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fa_miseAjourBoucle()
        Dim ts_nbCourant, ts_nbMax As Integer
        Dim ag_nbCourant, ag_nbMax As Integer
        Dim tempsAffich As TimeSpan

        Dim THS_nbIterSansAmelCourant, THS_numLaunchCourant As Integer

        ' Controle d'erreur pour ne pas faire crasher le thread principal
        Dim THSError As Boolean = False

        'Suspension de la disposition pour éviter le scintillement des objets lors du redimensionnement
        SuspendLayout()

        'Cas où le tabou n'est pas encore en marche (chargement des données)
        If Not v_param.ts_commencee Then
            ' During loading the general bar is fixed at 1 of 100.
            pgb_a.Maximum = 100 'En percentage pendant le chargement des données
            pgb_a.Value = 1
            lbl_chargement.ForeColor = Drawing.Color.Blue
            lbl_chargement.Font = New Drawing.Font(lbl_chargement.Font, FontStyle.Bold)
        End If
        ' These labels are rewritten on every tick, so the texts set in Formulaire_Localiser only
        ' show until the first update.
        lbl_nbCombinaison.Text = _tabTextLoc("_#2403")
        ' "E2" writes scientific notation with a three-digit exponent, e.g. 1.23E+045.
        lbl_nbCombinaison.Text &= v_param.nbCombinaison.ToString("E2")
        lbl_nbOpe.Text = _tabTextLoc("_#2820")
        lbl_nbOpe.Text &= v_param.nbSolEvaluees.ToString("N0")


        ' Partie Barre de progression
        ' ***************************************

        If v_param.ts_commencee AndAlso Not v_param.ts_termine Then
            '*******************
            'On affiche l'avancée du tabou (premier moteur)
            '*******************

            ' Initialisation de la progressbar global
            If v_param.activerAg Then
                ' When the genetic phase follows, the tabu search fills only the first half of the
                ' general bar. Example: 2 launches × 3 sub-problems × 100 iterations = 600,
                ' doubled to 1200.
                ts_nbMax = (v_param.ts_nbLaunch * v_param.nbSousPb * v_param.ts_nbIterMax) * 2
            Else
                ts_nbMax = (v_param.ts_nbLaunch * v_param.nbSousPb * v_param.ts_nbIterMax)
            End If

            'Numéro d'itération franchi 
            ts_nbCourant = ((v_param.ts_numLaunch * v_param.nbSousPb) + v_param.numSousPb) * v_param.ts_nbIterMax + v_param.ts_nbIterCourant

            'Avance sert au calcul de pourcentage d'avancement
            Dim avance As Integer = Math.Min(pgb_a.Maximum, ts_nbCourant)
            ' Maximum is raised past the value and set before Value, so the ProgressBar never gets
            ' a Value outside its range.
            If avance > ts_nbMax Then ts_nbMax = avance + 1
            'Mise à jour de la barre générale
            pgb_a.Maximum = ts_nbMax
            pgb_a.Value = avance

            ts_nbMax = v_param.ts_nbIterSansAmelMax
            'Nombre d'itérations sans amélioration
            ts_nbCourant = v_param.ts_nbIterSansAmelCourant
            'Avance sert au calcul de pourcentage d'avancement
            Dim avance2 As Integer = Math.Min(pgb_b.Maximum, ts_nbCourant)
            If avance2 > ts_nbMax Then ts_nbMax = avance2 + 1
            'Mise à jour de la barre de la boucle en cours
            pgb_b.Maximum = ts_nbMax
            pgb_b.Value = avance2

            pgb_b.Maximum = v_param.ts_nbIterSansAmelMax
            pgb_b.Value = Math.Min(pgb_b.Maximum, v_param.ts_nbIterSansAmelCourant)

            'Affichage en bleu du démarrage de la recherche tabou (premier moteur d'optimisation)
            lbl_TS.Font = New Drawing.Font(lbl_TS.Font, FontStyle.Bold)
            lbl_TS.ForeColor = Drawing.Color.Blue
            lbl_chargement.ForeColor = Drawing.Color.Black
            lbl_chargement.Font = New Drawing.Font(lbl_chargement.Font, FontStyle.Regular)
            pic_tsBleu.Visible = True
            pic_chargement.Visible = True
            pic_chargementBleu.Visible = False

            lbl_phase.Text = _tabTextLoc("_#2404")
            'Affichage du sous-problème pour mieux distinguer la courbe
            If v_param.nbSousPb > 1 Then _
            lbl_phase.Text &= _tabTextLoc("_#2821") & (v_param.numSousPb + 1) & " / " & v_param.nbSousPb

        ElseIf v_param.ag_commence AndAlso Not v_param.ag_termine Then
            '*******************
            'On affiche l'évolution de l'avancement de l'algorithme génétique
            '*******************

            ' Initialisation de la progressbar global
            ag_nbMax = (v_param.ag_nbGenMax) * 2
            ' The generation count is offset by ag_nbGenMax so the genetic phase fills the second
            ' half of the bar. Example: 50 generations max, generation 10 gives 60 of 100.
            ag_nbCourant = v_param.ag_numGeneration + v_param.ag_nbGenMax

            'Avance sert au calcul de pourcentage d'avancement
            Dim avance As Integer = ag_nbCourant
            If avance > ag_nbMax Then ag_nbMax = avance + 1

            'Mise à jour de la barre générale
            pgb_a.Maximum = ag_nbMax
            pgb_a.Value = avance

            'Initialisation de la deuxieme progressbar
            ag_nbMax = v_param.ag_nbGenSansAmelMax
            ag_nbCourant = v_param.ag_nbGenSansAmel
            Dim avance2 As Integer = ag_nbCourant
            If avance2 > ag_nbMax Then ag_nbMax = avance2 + 1
            'Mise à jour de la barre de la boucle en cours
            pgb_b.Maximum = ag_nbMax
            pgb_b.Value = avance2

            'Affichage en bleu du démarrage de l'algorithme génétique (second moteur d'optimisation)
            lbl_TS.Font = New Drawing.Font(lbl_TS.Font, FontStyle.Regular)
            lbl_TS.ForeColor = Drawing.Color.Black
            lbl_AG.Font = New Drawing.Font(lbl_AG.Font, FontStyle.Bold)
            lbl_AG.ForeColor = Drawing.Color.Blue
            lbl_chargement.ForeColor = Drawing.Color.Black
            lbl_chargement.Font = New Drawing.Font(lbl_chargement.Font, FontStyle.Regular)
            pic_agBleu.Visible = True
            pic_tsBleu.Visible = False
            pic_ts.Visible = True
            lbl_nbSousPb.Visible = False
            lbl_phase.Text = _tabTextLoc("_#2822")
        ElseIf v_param.ts_commencee AndAlso v_param.ts_termine Then
            'Ordo terminée dès la fin du premier moteur d'optimisation (tabou)
            pgb_a.Value = Math.Min(pgb_a.Maximum, ((v_param.ts_numLaunch * v_param.nbSousPb) + v_param.numSousPb) * v_param.ts_nbIterMax * 2)
            pgb_b.Value = pgb_b.Maximum
        End If

        'On affiche le numéro de lancement
        lbl_numLaunch.Text = CStr(v_param.ts_numLaunch + 1) & " / " & v_param.ts_nbLaunch

        tempsAffich = Now.Subtract(v_debut)

        ' Mise à jour du temps écoulé
        If tempsAffich.Hours > 0 Then
            ' Example: 1 h 5 min 7 s shows "1H 5:07", and under an hour 65 s shows "1:05".
            lbl_temps.Text = CStr(tempsAffich.Hours) & "H " & CStr(tempsAffich.Minutes) & ":" & tempsAffich.Seconds.ToString("00")
        Else
            lbl_temps.Text = CStr(tempsAffich.Minutes) & ":" & tempsAffich.Seconds.ToString("00")
        End If


        ' Si la date dernier redim est passe de 20 secondes alors on force le redim
        If Now.Subtract(v_DateLastRedim).TotalSeconds >= 20 Then
            fa_InitMinMax()
            v_DateLastRedim = DateTime.Now
        End If

        ' Si la date dernier refresh est depassee on refresh l'affichage
        If Now.Subtract(v_DateLastRefresh).TotalSeconds >= v_periodeRafraichissement Then

            ' Changer la priorite du thread pendant le rafraichissement
            System.Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.AboveNormal

            If Not (THSError) Then
                ' The chart is only rebuilt when the algorithm has flagged new solutions and
                ' scheduling is not finished.
                If v_param.miseAjourGraphique Then
                    If v_param.ordoTermine = False Then
                        Try
                            'Mise à jour des infos graphiques ou solutions
                            fa_majGraphique()

                            ' On garde en mémoire l'heure du dernier rafraichissement
                            v_DateLastRefresh = DateTime.Now

                        Catch ex As Exception
                            MessageBox.Show(ex.Message & System.Environment.NewLine & ex.StackTrace, _tabTextLoc("_#2405"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                        ' The flag is cleared even after a failed redraw, so no new attempt is
                        ' made until the algorithm sets it again.
                        v_param.miseAjourGraphique = False
                    End If
                End If
            End If

            'Normalisation de la priorité du thread à une valeur par défaut
            System.Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Normal

        End If

        THS_nbIterSansAmelCourant = v_param.ts_nbIterSansAmelCourant
        THS_numLaunchCourant = v_param.ts_numLaunch

        'Reprise de la disposition
        ResumeLayout()

        'Mise à jour de l'affichage
        Refresh()

    End Sub

    ''' <summary>
    ''' Met à jour l'affichage à la fin de l'ordo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fa_miseAjourFinalisation()

        'Fin de la recherche tabou : retour à l'affichage normal
        lbl_TS.Font = New Drawing.Font(lbl_TS.Font, FontStyle.Regular)
        lbl_TS.ForeColor = Drawing.Color.Black

        pic_ts.Visible = True
        pic_agBleu.Visible = False

        ' Si il y a eu une génération de l'algorithme génétique
        If v_param.ag_numGeneration > 0 Then
            pic_AG.Visible = True
            lbl_AG.Font = New Drawing.Font(lbl_AG.Font, FontStyle.Regular)
            lbl_AG.ForeColor = Drawing.Color.Black
        End If

        pgb_a.Minimum = 0
        ' Both bars are set to full (1 of 1) before they are hidden.
        pgb_a.Value = 1
        pgb_a.Maximum = 1

        pgb_b.Minimum = 0
        pgb_b.Value = 1
        pgb_b.Maximum = 1

        pgb_a.Visible = False
        pgb_b.Visible = False

        lbl_phase.Visible = False

        lbl_progressionGenerale.Visible = False
        lbl_numLaunch.Text = ""

        ' From here on btn_arret is disabled, so btn_fermer_Click closes the form instead of
        ' requesting a stop.
        btn_fermer.Text = _tabTextLoc("_#0684")
        btn_arret.Enabled = False

        'Mise à jour de l'affichage
        Refresh()

        ' Pending messages are processed so the final display is handled before the form closes.
        Windows.Forms.Application.DoEvents()

        ' Close raises FormClosing, which sets _formulaireFerme and arretDemande.
        Close()

    End Sub

    ''' <summary>
    ''' Permet la modification de la form "UiOrdonnancer"
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fa_miseAjour()
        Try

            ' Invoke waits for the UI thread, so each update finishes before this thread sleeps.
            Invoke(v_majDelegateInit)

            ' The loop ends when the algorithm reports completion or the form has been closed. A
            ' closed form is not invoked again.
            While Not v_param.ordoTermine AndAlso Not _formulaireFerme

                'On attaque la zone critique
                Invoke(v_majDelegateBoucle)
                'On sort de la zone critique
                System.Threading.Thread.Sleep(500)
            End While
            'Affichage final
            If Not _formulaireFerme Then Invoke(v_majDelegateFinal)

        Catch ex As Exception
            ' Any exception from the Invoke calls ends polling, asks the algorithm to stop and
            ' shows the internal error message unless the form has been closed.
            v_param.arretDemande = True
            If Not _formulaireFerme Then MessageBox.Show(_tabTextLoc("_#2824"), _tabTextLoc("_#2405"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Initialise les minimum et maximum pour le graphique
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fa_InitMinMax()
        Dim i As Integer

        ' Allez dans chaque indices pour init Min et max
        For i = 0 To v_UB.GetUpperBound(0)
            ' Sentinel values that any real point replaces. fa_majGraphique only applies the axis
            ' bounds once they have been replaced.
            v_UB(i) = Double.MinValue
            v_LB(i) = Double.MaxValue
        Next i

    End Sub

    ''' <summary>
    ''' Retient les valeurs minimales et maximales
    ''' </summary>
    ''' <param name="p_y1"></param>
    ''' <param name="p_y2"></param>
    ''' <remarks></remarks>
    Private Sub fa_SetMinMax(ByVal p_y1 As Double, ByVal p_y2 As Double)
        Dim maxSolutions, minSolutions As Double
        maxSolutions = Math.Max(v_UB(0), p_y1)
        minSolutions = Math.Min(v_LB(0), p_y1)

        ' on retient le Max et le min
        v_UB(0) = maxSolutions
        v_LB(0) = minSolutions

        maxSolutions = Math.Max(v_UB(1), p_y2)
        minSolutions = Math.Min(v_LB(1), p_y2)

        ' on retient le Max et le min
        v_UB(1) = maxSolutions
        v_LB(1) = minSolutions


    End Sub

    ''' <summary>
    ''' Met à jour le graphique
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fa_majGraphique()
        Dim tabDateMax(), tabQttGainMin() As Double
        Dim dateCourant As Date
        Dim k As Integer
        Dim uodAreaBoite As DataVisualization.Charting.ChartArea

        Dim serieHisto_NbRetard As DataVisualization.Charting.Series
        Dim serieScatter_Cmax As DataVisualization.Charting.Series

        Dim libelle As String = ""


        'Récupération du symbole décimal du country defined format
        Dim sDS As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator


        ' The chart is rebuilt on every refresh. Detach failures are ignored so a new chart is
        ' still created.
        If Not _oChart Is Nothing Then
            Try
                RemoveHandler _oChart.Customize, AddressOf Diagramme_evt_Customize
                _oChart.Dispose()
                _oChart = Nothing
            Catch ex As Exception

            End Try
        End If

        ' Diagramme
        _oChart = New CtlChart(_oBag)
        ' Clearing the panel removes the old chart control before the new one is docked.
        pan_Graphique.Controls.Clear()
        pan_Graphique.Controls.Add(_oChart)
        _oChart.Dock = DockStyle.Fill

        AddHandler _oChart.Customize, AddressOf Diagramme_evt_Customize
        _oChart.Initialiser()
        _oChart.Titles.Item(0).Font = New Font("Arial", 10, FontStyle.Bold)

        ' The title names the current sub-problem only during the tabu phase and only when there
        ' is more than one.
        If Not (v_param Is Nothing) AndAlso v_param.ts_commencee AndAlso Not v_param.ts_termine AndAlso v_param.nbSousPb > 1 Then
            _oChart.Titre_General = _tabTextLoc("_#2406") & _tabTextLoc("_#2825") & (v_param.numSousPb + 1) & " / " & v_param.nbSousPb
        Else
            _oChart.Titre_General = _tabTextLoc("_#2406")
        End If


        uodAreaBoite = _oChart.Ajouter_Diagramme(False)

        ' Axe horizontal : solution
        libelle = _tabTextLoc("_#2847")
        _oChart.Configurer_Axe_Horizontal(uodAreaBoite, libelle)
        uodAreaBoite.AxisX.LabelStyle.Angle = 0
        ' Axe 1 : Histogramme du nb retards
        libelle = _tabTextLoc("_#1003")
        _oChart.Configurer_Axe_Vertical(uodAreaBoite, libelle, False)
        uodAreaBoite.AxisY.TitleForeColor = _oChart.PaletteCustomColors(3)
        uodAreaBoite.AxisY.LabelStyle.Format = "#,##0"
        ' Axe 2 : Scatter CMax 
        libelle = _tabTextLoc("_#1000")
        _oChart.Configurer_Axe_Vertical(uodAreaBoite, libelle, True)
        uodAreaBoite.AxisY2.TitleForeColor = _oChart.PaletteCustomColors(0)
        uodAreaBoite.AxisY2.LabelStyle.Format = "g"
        '--------------------------------
        ' Creation des series
        serieHisto_NbRetard = _oChart.Ajouter_Serie(uodAreaBoite, DataVisualization.Charting.SeriesChartType.Column, True)
        serieHisto_NbRetard.Color = _oChart.PaletteCustomColors(3)

        serieScatter_Cmax = _oChart.Ajouter_Serie(uodAreaBoite, DataVisualization.Charting.SeriesChartType.Point, True)
        serieScatter_Cmax.Color = _oChart.PaletteCustomColors(0)
        ' End dates use the secondary axis with DateTime Y values.
        serieScatter_Cmax.YAxisType = DataVisualization.Charting.AxisType.Secondary

        ' on change les yValueType
        serieScatter_Cmax.YValueType = DataVisualization.Charting.ChartValueType.DateTime
        ' With zero solutions these arrays are empty, no point updates the bounds, and the date
        ' axis keeps its automatic scale.
        ReDim tabQttGainMin(v_param.nbSolutions - 1)

        ReDim tabDateMax(v_param.nbSolutions - 1)
        '-------------------------------------
        ' Chargement des valeurs
        If Not v_param Is Nothing Then

            For k = 0 To v_param.nbSolutions - 1
                tabQttGainMin(k) = v_param.EUi(k) ' EUi mini
                ' les dates en double (en jours fractionnaires depuis le 30/12/1899)
                dateCourant = _oOrdo.f_OrdoFlexibleInteger2Date(CInt(v_param.Cmax(k)))
                tabDateMax(k) = dateCourant.ToOADate()
                fa_SetMinMax(tabQttGainMin(k), tabDateMax(k))

            Next
        End If

        ' on ajoute au graph
        _oChart.Ajouter_Points(serieHisto_NbRetard, tabQttGainMin)
        ' on ajoute au graph
        _oChart.Ajouter_Points(serieScatter_Cmax, tabDateMax)

        ' Ajustements axe X
        uodAreaBoite.AxisX.Interval = 1
        ' One extra unit leaves room after the last column. Example: 10 solutions gives an axis up
        ' to 11, and Diagramme_evt_Customize blanks the "0" and "11" labels.
        uodAreaBoite.AxisX.Maximum = CDbl(v_param.nbSolutions + 1)
        uodAreaBoite.AxisX.MajorGrid.Enabled = False
        uodAreaBoite.AxisY.MajorGrid.Enabled = False
        uodAreaBoite.AxisY.MinorTickMark.Enabled = False


        ' Ajustement du Minimum du 2e axeY
        If v_UB(1) <> Double.MinValue AndAlso v_LB(1) <> Double.MaxValue Then
            ' Half a day is added on each side, so identical end dates still give a one-day range
            ' instead of a zero-width axis.
            uodAreaBoite.AxisY2.Maximum = DateTime.FromOADate(v_UB(1)).AddHours(12).ToOADate()
            uodAreaBoite.AxisY2.Minimum = DateTime.FromOADate(v_LB(1)).AddHours(-12).ToOADate()
        End If

    End Sub

    ''' <summary>
    ''' Gère l'affichage et le contenu des abcisses du répère principal
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Diagramme_evt_Customize(ByVal sender As Object, ByVal e As EventArgs)

        For Each etiquette As DataVisualization.Charting.CustomLabel In _oChart.ChartAreas(0).AxisX.CustomLabels
            ' Labels at 0 and at the axis Maximum fall on the padding and carry no solution. They
            ' are matched by their text.
            If etiquette.Text = "0" OrElse etiquette.Text = _oChart.ChartAreas(0).AxisX.Maximum.ToString() Then
                etiquette.Text = ""
            Else
                etiquette.Text = etiquette.Text
            End If
        Next
    End Sub

#End Region

#Region "BOUTONS"
    ''' <summary>
    ''' Permet de signaler à l'algo que l'on arrete
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_fermer.Click

		' btn_arret is enabled only while scheduling runs. Clicking then only requests a stop: the
		' form closes once the algorithm reports completion.
		If btn_arret.Enabled Then
			'Arrêt de l'évaluation lors du click sur le bouton
			v_param.arretDemande = True

			'Annulation en cours
			btn_fermer.Text = _tabTextLoc("_#2407")
		Else
			Close()
		End If

	End Sub

	''' <summary>
	''' Passage à la phase suivante du programme
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub btn_arret_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_arret.Click
		'On passe à la phase suivante du programme
		v_param.phaseSuivante = True

	End Sub

	''' <summary>
	''' Modifie la période de rafraichissement
	''' </summary>
	''' <remarks></remarks>
	Private Sub trb_frequence_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trb_frequence.Scroll
		'Si l'ascenseur de rafraichissement est tout à gauche
		Select Case trb_frequence.Value
			' The designer's starting slider Value (3) matches the field's initial 5 s and the "5
			' s." label, so these must change together.
			Case 0
				v_periodeRafraichissement = Integer.MaxValue
				lbl_periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2408", "Non rafraichie")
			Case 1
				v_periodeRafraichissement = 60
				lbl_periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2409", "60 s.")
			Case 2
				v_periodeRafraichissement = 10
				lbl_periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2410", "10 s.")
			Case 3
				v_periodeRafraichissement = 5
				lbl_periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2411", "5 s.")
			Case 4
				v_periodeRafraichissement = 1
				lbl_periode.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2412", "1 s.")
		End Select

	End Sub
#End Region

	''' <summary>
	''' Typage d'un delegue pour modifier la form
	''' </summary>
	''' <remarks></remarks>
	Private Delegate Sub delegateMiseaJour()
End Class
