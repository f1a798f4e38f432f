' A user control that shows and edits the detail of one project task: resource group and resource
' pickers, task name, progress, the to-plan and locked flags, planned and actual durations, start
' and end dates, and ten markers split over two strips. Charger reads _oBag, and only Localiser
' assigns it, so Localiser must run before Charger. Charger then binds the planning and the task
' management object, and edits flow back into that object through the Validated and CheckedChanged
' handlers. Actualise_Affichage copies values back from the same object for the sections named in
' a flag mask, and then calls Control_Agencer to reapply the read-only states.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataBaseAccess

Imports System.Drawing.Drawing2D

Public Class ctlDetailTacheProjet
  Inherits System.Windows.Forms.UserControl
  Implements IDetailTacheBase

#Region "Déclaration des variables"
  ''' <summary>
  ''' Localisation context used for every GetText call, the marker configuration and the detail
  ''' forms. It is set only by Localiser.
  ''' </summary>
  Private _oBag As claBag
  Private _oPlanning As AppLayer.ClaAppPlanning
  ''' <summary>
  ''' Task being displayed, set by Charger. Every edit handler and refresh reads or writes it, so
  ''' Charger must run before the user can interact with the control.
  ''' </summary>
  Private _oClasseGestion As claAppGestionTache
  ''' <summary>
  ''' Re-entrancy guard raised while the control writes into its own inputs. The resource and date
  ''' handlers do nothing while it is set.
  ''' </summary>
  Private _blnActionEncours As Boolean

  Private _blnPrgDown As Boolean
#End Region

#Region " Web Form Designer Generated Code "

  'Web Form Designer requires this call.
  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub
  ''' <summary>
  ''' Applies the marker strip background and clears the guard. The bag and planning arguments are
  ''' not kept here, so Localiser and Charger still have to supply them.
  ''' </summary>
  Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)
    MyBase.New()
    InitializeComponent()
    Me.Raz_Controle()

    _blnActionEncours = False
  End Sub
#End Region
#Region "evenements"
  Public Event Change_Planifier As IDetailTacheBase.Change_PlanifierEventHandler Implements IDetailTacheBase.Change_Planifier
  Public Event Change_Verrou As IDetailTacheBase.Change_VerrouEventHandler Implements IDetailTacheBase.Change_Verrou
  Public Event Change_Code_Ressource As IDetailTacheBase.Change_Code_RessourceEventHandler Implements IDetailTacheBase.Change_Code_Ressource
  Public Event Change_Code_Activite As IDetailTacheBase.Change_Code_ActiviteEventHandler Implements IDetailTacheBase.Change_Code_Activite
  Public Event ClickMarqueur As IDetailTacheBase.ClickMarqueurEventHandler Implements IDetailTacheBase.ClickMarqueur
#End Region

#Region "Procédures privées"
  ''' <summary>
  ''' Pushes the checkbox state into the task, then sets the box from the task's own value.
  ''' Change_Verrou is raised with that stored value, so listeners get what the task holds rather
  ''' than the raw click.
  ''' </summary>
  Private Sub Action_Verrouiller()
    _oClasseGestion.Verrouiller = Me.chk_Verrouille.Checked
    _blnActionEncours = True
    Me.chk_Verrouille.Checked = _oClasseGestion.Verrouiller
    _blnActionEncours = False
    RaiseEvent Change_Verrou(Me, _oClasseGestion.Verrouiller)
  End Sub
  ''' <summary>
  ''' A checked box calls Non_Planifier and an unchecked box calls Planifier. Each change of the box
  ''' triggers exactly one of the two.
  ''' </summary>
  Private Sub Action_A_Planifier()

    If Me.chk_APlanifier.Checked Then
      _oClasseGestion.Non_Planifier()
    Else
      _oClasseGestion.Planifier()
    End If
  End Sub

  ''' <summary>
  ''' Loads the configuration for markers 1 to 10 with a single reusable object. Markers 1–5 go to
  ''' the horizontal strip at the same index, and 6–10 go to the vertical strip at index minus 5;
  ''' for example, marker 7 becomes slot 2 of ctl_Marqueurs_V. Only markers that load and are active
  ''' get switched on and given a tooltip; all others are left as they are.
  ''' </summary>
  Private Sub Formulaire_Initialise_Marqueur()
    Dim lintCpt As Integer = 0
    Dim loConf As claAppgestionConfigMarqueur = New claAppgestionConfigMarqueur(_oBag, _oPlanning)
    For lintCpt = 1 To 10
      If loConf.Charger(lintCpt) Then
        'Si actif
        If loConf.EstActif Then
          If lintCpt < 6 Then
            Me.ctl_Marqueurs_H.MarqueurActif(lintCpt) = True
            Me.ctl_Marqueurs_H.SetToolTipMarqueur(lintCpt, loConf.Enregistrement.LABEL_MARQUEUR)
          Else
            Me.ctl_Marqueurs_V.MarqueurActif(lintCpt - 5) = True
            Me.ctl_Marqueurs_V.SetToolTipMarqueur(lintCpt - 5, loConf.Enregistrement.LABEL_MARQUEUR)
          End If
        End If
      End If
      ' Decharger runs on every pass, whether or not Charger succeeded, so the next index starts
      ' from an empty configuration.
      loConf.Decharger()
    Next
  End Sub

  Private Sub Formulaire_Initialise_Controle_Filtres(ByRef p_oDetailTache As claAppGestionTache)



  End Sub

#End Region


#Region " Evenements"
  ''' <summary>
  ''' The new code is pushed to the task only when the change comes from the user and not from the
  ''' control's own updates. Control_Agencer then reapplies the read-only rules, which can depend on
  ''' the new state.
  ''' </summary>
  Private Sub ctl_Ressource_Changement_Code(ByRef sender As Object, ByRef e As System.EventArgs) Handles ctl_Ressource.Changement_Code
    If Not _blnActionEncours Then

      _oClasseGestion.ChangeCodeRessource(Me.ctl_Ressource.GetCode, True, Windows.Forms.DialogResult.No)
      Me.Control_Agencer()
    End If
  End Sub

  ''' <summary>
  ''' Both pickers share this handler and get a new resource picker form each time they request one.
  ''' </summary>
  Private Sub f_Nouveau_Picker(ByRef sender As Object, ByVal e As System.EventArgs) Handles ctl_GroupeRessource.NouveauCodeLibellePicker, ctl_Ressource.NouveauCodeLibellePicker
    CType(sender, VsCodeLibellePicker).Picker = New frmPickerRessource(_oBag, _oPlanning)
  End Sub


  Private Sub chk_Verrouille_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Verrouille.CheckedChanged
    Me.Action_Verrouiller()
  End Sub

  ''' <summary>
  ''' Clicking the padlock flips the lock box unless it is read-only. The flip then flows through
  ''' CheckedChanged into Action_Verrouiller.
  ''' </summary>
  Private Sub pic_Verrou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Verrou.Click
    If Not Me.chk_Verrouille.ReadOnly Then
      Me.chk_Verrouille.Checked = Not Me.chk_Verrouille.Checked
    End If
  End Sub

  Private Sub chk_APlanifier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_APlanifier.CheckedChanged
    Me.Action_A_Planifier()
  End Sub


  ''' <summary>
  ''' Paints the lower right panel. A clip taller than 100 px is shrunk by 8 px in each direction.
  ''' Both gradient stops use the same colour, so the fill is solid. Three vertical guide lines at
  ''' offsets 0, 255 and 530 are drawn only if the shrunk height is still at least 100. For example,
  ''' a 400x200 clip becomes 392x192 and gets the lines, while a 300x104 clip becomes 292x96 and is
  ''' filled without lines.
  ''' </summary>
  Private Sub pnl_General_Droite_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl_General_Droite_Bas.Paint
    Dim lrct As Rectangle = e.ClipRectangle
    'Rectangle décalé pour fond décalé de toute la timebar
    If lrct.Height > 100 Then
      lrct.Height -= 8
      lrct.Width -= 8
    End If
    ' A LinearGradientBrush cannot be built on a zero-width or zero-height rectangle, so empty
    ' areas return before the brush is created.
    If lrct.Width <= 0 Then Exit Sub
    If lrct.Height = 0 Then Exit Sub
    Dim larrPinceauFond As LinearGradientBrush = New LinearGradientBrush(lrct, Color.FromArgb(-5383962), Color.FromArgb(-5383962), LinearGradientMode.Horizontal)
    e.Graphics.FillRectangle(larrPinceauFond, lrct)
    larrPinceauFond.Dispose()

    If lrct.Height < 100 Then Exit Sub
    e.Graphics.DrawLine(Pens.Beige, lrct.Left, lrct.Top, lrct.Left, lrct.Bottom)
    e.Graphics.DrawLine(Pens.Beige, lrct.Left + 255, lrct.Top, lrct.Left + 255, lrct.Bottom)
    e.Graphics.DrawLine(Pens.Beige, lrct.Left + 530, lrct.Top, lrct.Left + 530, lrct.Bottom)
  End Sub

  Private Sub prg_Entete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    If _blnActionEncours Then Exit Sub
    _blnPrgDown = True
  End Sub


  ''' <summary>
  ''' The guard makes this handler ignore its own reset of BoxDate. A date on or before the picker's
  ''' MinDate is refused with a localised message and replaced by the task's current start date; any
  ''' other date is written to the task.
  ''' </summary>
  Private Sub dte_Debut_Reglage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Debut_Tache.Validated
    If _blnActionEncours Then Exit Sub
    _blnActionEncours = True

    Dim ldteFR As Date
    ldteFR = Me.dte_Debut_Tache.MinDate
    If Me.dte_Debut_Tache.BoxDate <= ldteFR Then
      MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1337", "La date saisie n'est pas valide"))
      Me.dte_Debut_Tache.BoxDate = _oClasseGestion.Date_Debut_Tache
    Else
      _oClasseGestion.Date_Debut_Tache = Me.dte_Debut_Tache.BoxDate
    End If
    _blnActionEncours = False
  End Sub


  ''' <summary>
  ''' Same rule as the start date: a date on or before MinDate is refused and restored from the
  ''' task's end date, otherwise it is stored in the task.
  ''' </summary>
  Private Sub dte_Fin_Tache_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Fin_Tache.Validated
    If _blnActionEncours Then Exit Sub
    _blnActionEncours = True
    Dim ldteFR As Date
    ldteFR = Me.dte_Fin_Tache.MinDate
    If Me.dte_Fin_Tache.BoxDate <= ldteFR Then
      MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1337", "La date saisie n'est pas valide"))
      Me.dte_Fin_Tache.BoxDate = _oClasseGestion.Date_Fin_Tache
    Else
      _oClasseGestion.Date_Fin_Tache = Me.dte_Fin_Tache.BoxDate
    End If
    _blnActionEncours = False

  End Sub

  ''' <summary>
  ''' Stores the planned duration as an Integer each time the field is validated. Unlike the date
  ''' handlers, this one does not check the guard.
  ''' </summary>
  Private Sub tps_Prevue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Prevue.Validated
    _oClasseGestion.Duree_Passage_Prevue = CType(tps_Prevue.Valeur, Integer)
  End Sub


    ''' <summary>
    ''' Horizontal strip slots 1–5 already match the global marker numbers, so the event is passed
    ''' on unchanged.
    ''' </summary>
    Private Sub ctl_Marqueurs_H_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Handles ctl_Marqueurs_H.ClickMarqueur
    RaiseEvent ClickMarqueur(Me, e)

    End Sub

    ''' <summary>
    ''' The vertical strip numbers its slots 1–5, so 5 is added to give global markers 6–10; for
    ''' example, local slot 3 is raised as marker 8.
    ''' </summary>
    Private Sub ctl_Marqueurs_V_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Handles ctl_Marqueurs_V.ClickMarqueur
    RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(CShort(e.Num_Marqueur + 5)))
    End Sub

#End Region

    ''' <summary>
    ''' Binds the control to a task. It sets the picker titles and labels from registry wording,
    ''' then fills the code and label only for a group or resource that is loaded; otherwise the
    ''' picker keeps its previous content. It then copies the name, progress, flags, planned
    ''' duration and start date. The shown path always returns True.
    ''' </summary>
    Public Function Charger(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Charger
        _oPlanning = p_oPlanning
        _oClasseGestion = p_oDetail

        'MODIF 30/04/2012---------------DEBUT
        Me.ctl_GroupeRessource.TitrePicker = _oBag.Local.GetText(My.Resources.ID_RES, "_#1338", "Liste de sélection des %1", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.LIB_GRP_RESSOURCE_SING))
        Me.ctl_Ressource.TitrePicker = _oBag.Local.GetText(My.Resources.ID_RES, "_#3238", "Liste de sélection des ressources '%1'", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.LIB_RESSOURCE_SING))
        'MODIF 30/04/2012---------------FIN

        ' Chargement des données si nécessaire
        Me.ctl_GroupeRessource.Label_Texte = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.LIB_GRP_RESSOURCE_SING)
        Me.ctl_Ressource.Label_Texte = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.LIB_RESSOURCE_SING)

        If p_oDetail.GroupeRessource.EstCharger Then
            Me.ctl_GroupeRessource.SetCode(p_oDetail.GroupeRessource.Enregistrement.COD_GROUPE_RESSOURCE)
            Me.ctl_GroupeRessource.SetLibelle(p_oDetail.GroupeRessource.Enregistrement.LIB_GROUPE_RESSOURCE)
        End If

        If p_oDetail.Ressource.EstCharger Then
            Me.ctl_Ressource.SetCode(p_oDetail.Ressource.Enregistrement.COD_RESSOURCE)
            Me.ctl_Ressource.SetLibelle(p_oDetail.Ressource.Enregistrement.LIB_RESSOURCE)
        End If

        Me.txt_NomTache.BoxText = p_oDetail.Enregistrement.LIB_TACHE


        ' Controle des libellés des sélections
        Me.ctl_GroupeRessource.Label_Texte = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.LIB_GRP_RESSOURCE_SING)
        Me.ctl_Ressource.Label_Texte = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.LIB_RESSOURCE_SING)

    ' Marker brushes come from _oClasseGestion.ColGestionMarqueurs, so this call must come after
    ' the task is assigned above.
    f_Actualise_Marqueurs()

        Me.prg_Entete.Valeur_Minimum = 0
        Me.prg_Entete.Valeur_Maximum = 100
        ' The bar range is fixed at 0–100 before the progress is applied, so the value is read as
        ' a percentage.
        Me.prg_Entete.Etat_Avancement = p_oDetail.Enregistrement.DEGRE_AVANCEMENT

        ' Formats an integral progress as a decimal followed by a percent sign; for example, 45
        ' gives "45%".
        Me.lbl_Prct_Avancement.Text = String.Format("{0:d}%", p_oDetail.Enregistrement.DEGRE_AVANCEMENT)
        Me.chk_APlanifier.Checked = p_oDetail.Enregistrement.FLAG_TACHE_A_PLANIFIER
        Me.chk_Verrouille.Checked = p_oDetail.Enregistrement.FLAG_TACHE_VERROUILLEE
        Me.tps_Prevue.Valeur = p_oDetail.Enregistrement.DUREE_PASSAGE_PREVUE

        ' Chargement des combos , date debut

        Me.dte_Debut_Tache.BoxDate = p_oDetail.Enregistrement.DATE_DEBUT_TACHE

        ' The pickers take their choice lists from the planning's group and resource datasets.
        Me.ctl_GroupeRessource.Source = _oPlanning.dsGroupeRessource
        Me.ctl_Ressource.Source = _oPlanning.dsRessource


        Me.Formulaire_Initialise_Marqueur()
        Me.Formulaire_Initialise_Controle_Filtres(p_oDetail)

        Return True
    End Function

    ''' <summary>
    ''' Reapplies visibility and read-only rules. The duration checkboxes are hidden and the group
    ''' picker is always read-only. The actual duration is shown only when it differs from the
    ''' planned one; for example, 120 against 90 shows it, and 90 against 90 hides it. In read-only
    ''' planning mode, the resource is locked, and a restricted user gets a full lock while other
    ''' users get only certain fields locked. In edit mode, the lock follows the task's own flag.
    ''' </summary>
    Public Sub Control_Agencer() Implements IDetailTacheBase.Control_Agencer


        Me.tps_Prevue.CheckBoxVisible = False
        Me.tps_Actualise.CheckBoxVisible = False


        Me.ctl_GroupeRessource.ReadOnly = True


        If Me.tps_Prevue.Valeur <> Me.tps_Actualise.Valeur Then
            Me.tps_Actualise.Visible = True
        Else
            Me.tps_Actualise.Visible = False
        End If

        If _oPlanning.ModeSaisie = eModeSaisie.ReadOnly Then
            Me.ctl_Ressource.ReadOnly = True
            If _oPlanning.Utilisateur_Courant.Test_Acces_Restreint() Then
                Me.Verrouiller(True)
            Else
                Me.lbl_Avancement.Enabled = False
                Me.txt_NomTache.ReadOnly = True
                Me.tps_Actualise.ReadOnly = True
                Me.tps_Prevue.ReadOnly = True
            End If
        Else
            Me.Verrouiller(_oClasseGestion.Verrouiller)
        End If
    End Sub

    '=================================================
    Public Sub Localiser(ByRef p_oBag As claBag) Implements IDetailTacheBase.Localiser
        ' Stores the bag for later use by Charger, the date checks and the detail forms. Each
        ' label is looked up by resource key, with the French text as fallback.
        _oBag = p_oBag

        Me.txt_NomTache.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1329", "Descriptif de la tâche ")
        Me.lbl_Avancement.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0386", "Avancement :")
        Me.chk_APlanifier.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1331", "Tâche à planifier")
        Me.chk_Verrouille.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1332", "Tâche verrouillée")

        Me.lbl_debut.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0644", "Début")
        Me.dte_Debut_Tache.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0644", "Début")
        Me.dte_Debut_Plus_Tot.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1334", "Au plus tôt")
        Me.lbl_duree.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0650", "Durée")
        Me.lbl_prevue.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1316", "Prévue")
        Me.tps_Prevue.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1316", "Prévue")
        Me.tps_Actualise.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1339", "Actualisé")

        Me.dte_Fin_Tache.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0645", "Fin")
        Me.dte_Fin_Plus_Tard.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1335", "Au plus tard")

    End Sub

    '=================================================
    Public Sub Raz_Controle() Implements IDetailTacheBase.Raz_Controle
        ' Uses the same colour as the background fill in the panel paint handler.
        Me.ctl_Marqueurs_V.BackColor = Color.FromArgb(-5383962)

    End Sub

    ''' <summary>
    ''' Returns False without writing anything, because edits already reach the task through the
    ''' field handlers.
    ''' </summary>
    Public Function Sauvegarder(ByRef p_oPlanning As ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Sauvegarder
        Return False
    End Function


    ''' <summary>
    ''' The lock argument governs the planned duration and both task dates, and the actual duration
    ''' is always read-only. The two checkboxes follow a separate rule: they stay editable unless
    ''' the planning is read-only and the current user has restricted access.
    ''' </summary>
    Public Sub Verrouiller(ByVal p_blnVerrou As Boolean) Implements IDetailTacheBase.Verrouiller

        Dim p_blnSaisissable As Boolean
        If _oPlanning.ModeSaisie = eModeSaisie.ReadOnly Then
            p_blnSaisissable = Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint()
        Else
            p_blnSaisissable = True
        End If

        Me.tps_Prevue.ReadOnly = p_blnVerrou
        Me.tps_Actualise.ReadOnly = True
        Me.dte_Debut_Tache.ReadOnly = p_blnVerrou
        Me.dte_Fin_Tache.ReadOnly = p_blnVerrou
        If p_blnVerrou Then
            Me.pic_Verrou.Image = My.Resources.Images.cadenas_ferme24
        Else
            Me.pic_Verrou.Image = My.Resources.Images.cadenas_ouvert24
        End If
        Me.chk_Verrouille.ReadOnly = Not (p_blnSaisissable)
        Me.chk_APlanifier.ReadOnly = Not (p_blnSaisissable)

    End Sub


    Public Sub Actualise_Affichage(ByVal eType As eTypeActualisation) Implements IDetailTacheBase.Actualise_Affichage


        ' eType is a bit mask, so several sections can be refreshed in one call; each test
        ' isolates one flag.
        If (eType And eTypeActualisation.TypeActuDate) <> 0 Then
            Me.dte_Debut_Plus_Tot.BoxDate = _oClasseGestion.Date_Debut_Plus_Tot
            Me.dte_Debut_Tache.BoxDate = _oClasseGestion.Date_Debut_Tache
            Me.dte_Fin_Plus_Tard.BoxDate = _oClasseGestion.Date_Fin_Plus_Tard
            Me.dte_Fin_Tache.BoxDate = _oClasseGestion.Date_Fin_Tache

        End If
        If (eType And eTypeActualisation.TypeActuTps_Prevue) <> 0 Then
            Me.tps_Prevue.Valeur = _oClasseGestion.Duree_Passage_Prevue
        End If
        If (eType And eTypeActualisation.TypeActuTps_Actualise) <> 0 Then
            Me.tps_Actualise.Valeur = _oClasseGestion.Duree_Total_Planifie
        End If

        ' The And result is converted to Boolean, so any non-zero bit counts as True, the same as
        ' the explicit <> 0 tests above.
        If eType And eTypeActualisation.TypeActuAvancement Then
            Me.lbl_Prct_Avancement.Text = String.Format("{0:d}%", _oClasseGestion.Etat_Avancement)

            Me.prg_Entete.Etat_Avancement = _oClasseGestion.Etat_Avancement

        End If

        If eType And eTypeActualisation.TypeActuMarqueur Then

      f_Actualise_Marqueurs()
        End If

        ' Any one of these five flags reloads the name, both flags and both pickers. Unlike
        ' Charger, it clears a picker whose group or resource is not loaded. It ends with
        ' Control_Agencer because the lock flag may have changed.
        If eType And (eTypeActualisation.TypeActuLib_Processus Or eTypeActualisation.TypeActuGeneral Or eTypeActualisation.TypeActu_Autre Or eTypeActualisation.TypeActuLib_Fonction Or eTypeActualisation.TypeActuLib_Ouvrage) Then
            Me.txt_NomTache.BoxText = _oClasseGestion.Libelle
            Me.chk_Verrouille.Checked = _oClasseGestion.Verrouiller
            Me.chk_APlanifier.Checked = _oClasseGestion.A_Planifier

                If _oClasseGestion.GroupeRessource.EstCharger Then
                    Me.ctl_GroupeRessource.SetCode(_oClasseGestion.GroupeRessource.Enregistrement.COD_GROUPE_RESSOURCE)
                    Me.ctl_GroupeRessource.SetLibelle(_oClasseGestion.GroupeRessource.Enregistrement.LIB_GROUPE_RESSOURCE)
                Else
                    Me.ctl_GroupeRessource.SetCode(String.Empty)
                Me.ctl_GroupeRessource.SetLibelle(String.Empty)
                End If

            If _oClasseGestion.Ressource.EstCharger Then
                    Me.ctl_Ressource.SetCode(_oClasseGestion.Ressource.Enregistrement.COD_RESSOURCE)
                    Me.ctl_Ressource.SetLibelle(_oClasseGestion.Ressource.Enregistrement.LIB_RESSOURCE)
                Else
                Me.ctl_Ressource.SetCode(String.Empty)
                Me.ctl_Ressource.SetLibelle(String.Empty)
                End If
            Me.Control_Agencer()
        End If

    End Sub

  ''' <summary>
  ''' Slots 1–5 go to the horizontal strip and 6–10 to the vertical strip at index minus 5.
  ''' blnIsInactifVisible is read back after each GetBrushMarqueur call and applied to the same
  ''' slot.
  ''' </summary>
  Private Sub f_Actualise_Marqueurs()

    Dim lintCpt As Integer
    Dim blnIsInactifVisible As Boolean = True
    For lintCpt = 1 To 5
      Me.ctl_Marqueurs_H.MarqueurBrush(lintCpt) = _oClasseGestion.ColGestionMarqueurs.GetBrushMarqueur(lintCpt, blnIsInactifVisible)
      Me.ctl_Marqueurs_H.MarqueurInactifVisible(lintCpt) = blnIsInactifVisible

    Next

    For lintCpt = 6 To 10
      Me.ctl_Marqueurs_V.MarqueurBrush(lintCpt - 5) = _oClasseGestion.ColGestionMarqueurs.GetBrushMarqueur(lintCpt, blnIsInactifVisible)
      Me.ctl_Marqueurs_V.MarqueurInactifVisible(lintCpt - 5) = blnIsInactifVisible
    Next
  End Sub

  ''' <summary>
  ''' The detail form is built on every request but shown only for a non-blank code, and only in
  ''' read-only mode. It is disposed in both cases.
  ''' </summary>
  Private Sub ctl_GroupeRessource_Affiche_Code(ByRef sender As Object, ByVal e As VsCodeLibellePicker.eventCodeLibelle) Handles ctl_GroupeRessource.Affiche_Code
        Dim lFrmGROUPE_RESSOURCE As frmDetailGroupe_Ressource = New frmDetailGroupe_Ressource(_oBag, _oPlanning, Nothing, New claPaletteDP)

        If Me.ctl_GroupeRessource.GetCode.Trim.Length > 0 Then
            lFrmGROUPE_RESSOURCE.Formulaire_Configurer(eModeSaisie.ReadOnly, Me.ctl_GroupeRessource.GetCode)
            lFrmGROUPE_RESSOURCE.ShowDialog(Me.ParentForm)
        End If
        lFrmGROUPE_RESSOURCE.Dispose()
    End Sub

    Private Sub ctl_Ressource_Affiche_Code(ByRef sender As Object, ByVal e As VsCodeLibellePicker.eventCodeLibelle) Handles ctl_Ressource.Affiche_Code
        Dim lFrmRESSOURCE As frmDetailRessource = New frmDetailRessource(_oBag, _oPlanning, Nothing, New claPaletteDP)

        If Me.ctl_Ressource.GetCode.Trim.Length > 0 Then
            lFrmRESSOURCE.Formulaire_Configurer(eModeSaisie.ReadOnly, Me.ctl_Ressource.GetCode)
            lFrmRESSOURCE.ShowDialog(Me.ParentForm)
        End If
        lFrmRESSOURCE.Dispose()
    End Sub

    ''' <summary>
    ''' The task name is written back only when the field is validated, not on each keystroke.
    ''' </summary>
    Private Sub txt_NomTache_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NomTache.Validated
        Me._oClasseGestion.Libelle = Me.txt_NomTache.BoxText
    End Sub

    ''' <summary>
    ''' The bar range is set to 0–100 in Charger, so converting the progress to Short stays in
    ''' range.
    ''' </summary>
    Private Sub prg_Entete_Etat_Avancement_Change(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Entete.Etat_Avancement_Change
        Me._oClasseGestion.Etat_Avancement = CShort(Me.prg_Entete.Etat_Avancement)
    End Sub
End Class
