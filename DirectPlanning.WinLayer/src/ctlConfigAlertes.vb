' Edits a planning's alert settings. There are three task-timing alerts (the task starts too
' early, is late, or risks being late), each with an hour offset and a colour, plus colours for
' cycle or impossible-move alerts and for manual alerts. Controle_Charger copies values from the
' planning's SysRegistre into the controls, and Controle_Sauvegarder validates them and writes
' them back. Each save that changes a value raises refresh flags on Formulaire_Conteneur.
' Controle_Agencer_Alertes keeps the enabled states consistent with the checkboxes, and the right
' button of each colour box opens a colour picker.
Imports CalreVo.Kernel

Public Class ctlConfigAlertes

#Region "Initialisations"

#Region "Constructeur"
    ''' <summary>
    ''' InitializeComponent must run after the base constructor and before any named control is used
    ''' by the overrides below.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag)
        MyBase.New(p_oBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
#End Region

#Region "Controle_Initialiser"
    ''' <summary>
    ''' Sets the localisation code and title, then applies the enable rules to the designer's
    ''' initial checkbox states; later Checked changes made by Controle_Charger re-run them through
    ''' the CheckedChanged handler.
    ''' </summary>
    Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        _strCode_Localisation = "_#1175"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")

        Controle_Agencer_Alertes()
    End Sub
#End Region

#Region "Controle_Localiser"
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()

        ' Section captions get " :" appended after translation, so the colon is never part of the
        ' resource text.
        lin_Alerte_Description.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1176", "Déclencher un message d'alerte pour les évenements suivants") & " :"

        chk_Alerte_trop_tot.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#0001", "La tâche débute trop tôt")
        chk_Alerte_trop_tard.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#0003", "La tâche est en retard")
        chk_Alerte_risque_trop_tard.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#0002", "La tâche risque d'être en retard")

        lbl_trop_tot_1.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1177", "La tâche débute")
        lbl_trop_tot_2.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1178", "heure(s) avant sa date de début au plus tôt")

        lbl_trop_tard_1.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1179", "La tâche se termine")
        lbl_trop_tard_2.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1180", "heure(s) après sa date de fin au plus tard")

        ' Reuses key _#1179 because the late and at-risk sentences start with the same words; only
        ' their second halves differ.
        lbl_risque_trop_tard_1.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1179", "La tâche se termine")
        lbl_risque_trop_tard_2.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1181", "heure(s) avant sa date de fin au plus tard")

        lin_Alerte_autres.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1182", "Autres messages d'alerte et couleurs associées") & " :"

        txt_Couleur_cycle.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1183", "Cycles détectés ou déplacements impossibles") & " :"
        txt_Couleur_manuelle.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1184", "Alerte manuelle sur les tâches") & " :"

        ' All six offset controls receive the same label text, the screen title's key _#1175.
        txt_Delta_trop_tot.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")
        txt_Delta_trop_tard.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")
        txt_Delta_risque_trop_tard.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")

        tps_Delta_Trop_Tot.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")
        tps_Delta_Trop_Tard.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")
        tps_Delta_Risque_Trop_Tard.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1175", "Configuration des alertes")
    End Sub
#End Region

#Region "Controle_Charger"
    ''' <summary>
    ''' Loads the settings into the controls; always returns True.
    ''' </summary>
    Overrides Function Controle_Charger(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)

        With _oPlanning.SysRegistre
            chk_Alerte_trop_tot.Checked = .Alerte_Trop_Tot
            chk_Alerte_trop_tard.Checked = .Alerte_Trop_Tard
            chk_Alerte_risque_trop_tard.Checked = .Alerte_Risque_Trop_Tard

            ' The offsets go through Int16 locals, the same type Controle_Sauvegarder converts
            ' back to, so a load followed by a save leaves unchanged values equal.
            Dim intDeltaTrop_Tot, intDeltaTrop_Tard, intDeltaRisque_Trop_Tard As Int16
            intDeltaTrop_Tot = .Delta_Alerte_Trop_Tot
            intDeltaTrop_Tard = .Delta_Alerte_Trop_Tard
            intDeltaRisque_Trop_Tard = .Delta_Alerte_Risque_Trop_Tard

            tps_Delta_Trop_Tot.Valeur = intDeltaTrop_Tot
            tps_Delta_Trop_Tard.Valeur = intDeltaTrop_Tard
            tps_Delta_Risque_Trop_Tard.Valeur = intDeltaRisque_Trop_Tard

            ' Colours are stored as ARGB integers: a stored -65536 (0xFFFF0000) becomes opaque
            ' red, and ToArgb in Controle_Sauvegarder turns it back into the same integer.
            txt_Couleur_trop_tot.BoxRoBackColor = System.Drawing.Color.FromArgb(.Get_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_TROP_TOT_COULEUR))
            txt_Couleur_trop_tard.BoxRoBackColor = System.Drawing.Color.FromArgb(.Get_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_TROP_TARD_COULEUR))
            txt_Couleur_risque_trop_tard.BoxRoBackColor = System.Drawing.Color.FromArgb(.Get_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_RISQUE_TROP_TARD_COULEUR))

            txt_Couleur_cycle.BoxRoBackColor = System.Drawing.Color.FromArgb(.Get_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_CYCLE_COULEUR))
            txt_Couleur_manuelle.BoxRoBackColor = System.Drawing.Color.FromArgb(.Get_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_MANUELLE_COULEUR))

        End With

        ' For order-type plannings the colour panels, description line and cycle colour box are
        ' hidden, but their values are still loaded and later saved unchanged.
        If _oPlanning.Type_Planning = eTypePlanning.TYPE_PLANNING_COMMANDE Then
            Panel_couleurs1.Visible = False
            Panel_couleurs2.Visible = False
            lin_Alerte_Description.Visible = False
            txt_Couleur_cycle.Visible = False
        End If

        Return True
    End Function
#End Region

#Region "Controle_Sauvegarder"
    ''' <summary>
    ''' Returns False and writes nothing when validation fails; otherwise stores every setting and
    ''' returns True.
    ''' </summary>
    Overrides Function Controle_Sauvegarder(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        ' The at-risk alert needs a positive offset. This check runs before the With block, so a
        ' rejected save leaves SysRegistre untouched. The checkbox can only be checked while the
        ' late alert is checked, because Controle_Agencer_Alertes clears it otherwise.
        If chk_Alerte_risque_trop_tard.Checked = True AndAlso tps_Delta_Risque_Trop_Tard.Valeur = 0 Then
            MessageBox.Show(Bag.Local.GetText(My.Resources.ID_RES, "_#1185", "La durée associée à l'alerte 'La tâche risque d'être en retard' doit être supérieure à 0."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        With _oPlanning.SysRegistre
            ' On a single-line If, every colon-separated statement belongs to Then, so the refresh
            ' flag is raised and the value stored only when the checkbox differs from the stored
            ' setting.
            If .Alerte_Trop_Tot <> chk_Alerte_trop_tot.Checked Then Formulaire_Conteneur.Force_Actualisation = True : .Alerte_Trop_Tot = chk_Alerte_trop_tot.Checked

            If .Alerte_Trop_Tard <> chk_Alerte_trop_tard.Checked Then Formulaire_Conteneur.Force_Actualisation = True : .Alerte_Trop_Tard = chk_Alerte_trop_tard.Checked

            If .Alerte_Risque_Trop_Tard <> chk_Alerte_risque_trop_tard.Checked Then Formulaire_Conteneur.Force_Actualisation = True : .Alerte_Risque_Trop_Tard = chk_Alerte_risque_trop_tard.Checked

            Dim intDeltaTrop_Tot, intDeltaTrop_Tard, intDeltaRisque_Trop_Tard As Int16
            ' A Valeur outside -32768 to 32767 makes CType throw OverflowException, after the
            ' checkbox settings above have already been written.
            intDeltaTrop_Tot = CType(tps_Delta_Trop_Tot.Valeur, Int16)
            intDeltaTrop_Tard = CType(tps_Delta_Trop_Tard.Valeur, Int16)
            intDeltaRisque_Trop_Tard = CType(tps_Delta_Risque_Trop_Tard.Valeur, Int16)

            ' Offset changes raise Force_Actualisation_Alerte as well as Force_Actualisation;
            ' checkbox changes raise only the latter.
            If .Delta_Alerte_Trop_Tot <> intDeltaTrop_Tot Then Formulaire_Conteneur.Force_Actualisation = True : Formulaire_Conteneur.Force_Actualisation_Alerte = True : .Delta_Alerte_Trop_Tot = intDeltaTrop_Tot
            If .Delta_Alerte_Trop_Tard <> intDeltaTrop_Tard Then Formulaire_Conteneur.Force_Actualisation = True : Formulaire_Conteneur.Force_Actualisation_Alerte = True : .Delta_Alerte_Trop_Tard = intDeltaTrop_Tard
            If .Delta_Alerte_Risque_Trop_Tard <> intDeltaRisque_Trop_Tard Then Formulaire_Conteneur.Force_Actualisation = True : Formulaire_Conteneur.Force_Actualisation_Alerte = True : .Delta_Alerte_Risque_Trop_Tard = intDeltaRisque_Trop_Tard

            ' Colours are written unconditionally and raise no flag here, because
            ' Action_Ouvrir_ColorPicker already raised Force_Actualisation when a colour actually
            ' changed.
            .Set_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_TROP_TOT_COULEUR, txt_Couleur_trop_tot.BoxRoBackColor.ToArgb)
            .Set_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_TROP_TARD_COULEUR, txt_Couleur_trop_tard.BoxRoBackColor.ToArgb)
            .Set_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_RISQUE_TROP_TARD_COULEUR, txt_Couleur_risque_trop_tard.BoxRoBackColor.ToArgb)

            .Set_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_CYCLE_COULEUR, txt_Couleur_cycle.BoxRoBackColor.ToArgb)
            .Set_Valeur_Registre(eChapitreSysRegistre.SYSREGISTRE_GENERAL, eSousChapitreSysRegistre_General.SYSREGISTRE_GENERAL_ALERTES, eCleSysRegistre_Alertes.ALERTE_MANUELLE_COULEUR, txt_Couleur_manuelle.BoxRoBackColor.ToArgb)

        End With
        Return True
    End Function
#End Region

#Region "Fonctions/Procédures privées"

    ''' <summary>
    ''' Enables each offset and colour box only when its alert is checked. The at-risk alert depends
    ''' on the late alert: unchecking "late" disables and unchecks "at risk". That uncheck raises
    ''' CheckedChanged and re-enters this method, and the nested call takes the same Else branch, so
    ''' the end state does not change.
    ''' </summary>
    Private Sub Controle_Agencer_Alertes()

        If chk_Alerte_trop_tot.Checked = True Then
            tps_Delta_Trop_Tot.Enabled = True
            txt_Couleur_trop_tot.Enabled = True
        Else
            tps_Delta_Trop_Tot.Enabled = False
            txt_Couleur_trop_tot.Enabled = False
        End If

        If chk_Alerte_trop_tard.Checked = True Then
            tps_Delta_Trop_Tard.Enabled = True
            txt_Couleur_trop_tard.Enabled = True

            chk_Alerte_risque_trop_tard.Enabled = True

            ' Reached only when the late alert is checked, so the at-risk controls follow their
            ' own checkbox.
            If chk_Alerte_risque_trop_tard.Checked = True Then
                tps_Delta_Risque_Trop_Tard.Enabled = True
                txt_Couleur_risque_trop_tard.Enabled = True
            Else
                tps_Delta_Risque_Trop_Tard.Enabled = False
                txt_Couleur_risque_trop_tard.Enabled = False
            End If

        Else
            chk_Alerte_risque_trop_tard.Enabled = False
            chk_Alerte_risque_trop_tard.Checked = False
            tps_Delta_Trop_Tard.Enabled = False
            txt_Couleur_trop_tard.Enabled = False

            tps_Delta_Risque_Trop_Tard.Enabled = False
            txt_Couleur_risque_trop_tard.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a colour for one colour box; Cancel leaves the box unchanged.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker(ByVal p_TextBox As CalreVo.Controls.VSTextBox)
        Dim oPalette As New claPaletteDP
        Dim frmColor As New CalreVo.Kernel.frmColorPicker

        frmColor.StartPosition = FormStartPosition.CenterScreen
        frmColor.ShowInTaskbar = False

        ' Seeds the picker with the box's current colour so it opens on the existing choice.
        frmColor.Formulaire_Configurer(oPalette, p_TextBox.BoxRoBackColor)
        If frmColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The flag is raised only when the chosen colour differs, so confirming the same
            ' colour does not force a refresh.
            If p_TextBox.BoxRoBackColor <> frmColor.CouleurChoisie Then Formulaire_Conteneur.Force_Actualisation = True
            p_TextBox.BoxRoBackColor = frmColor.CouleurChoisie
        End If
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' explicitly whatever the dialog result.
        frmColor.Dispose()

    End Sub

#End Region

#Region "EvenementsControles"
    ''' <summary>
    ''' One handler serves all three checkboxes because any of them can change the enable rules,
    ''' including the dependency of "at risk" on "late".
    ''' </summary>
    Private Sub chk_Alerte_xxx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Alerte_trop_tot.CheckedChanged, chk_Alerte_trop_tard.CheckedChanged, chk_Alerte_risque_trop_tard.CheckedChanged
        Controle_Agencer_Alertes()
    End Sub
    ''' <summary>
    ''' Each colour box's right button passes the box itself, so the picker reads and writes that
    ''' box's colour.
    ''' </summary>
    Private Sub txt_Couleur_trop_tot_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur_trop_tot.RightButtonClick
        Action_Ouvrir_ColorPicker(txt_Couleur_trop_tot)
    End Sub
    Private Sub txt_Couleur_trop_tard_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur_trop_tard.RightButtonClick
        Action_Ouvrir_ColorPicker(txt_Couleur_trop_tard)
    End Sub
    Private Sub txt_Couleur_risque_trop_tard_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur_risque_trop_tard.RightButtonClick
        Action_Ouvrir_ColorPicker(txt_Couleur_risque_trop_tard)
    End Sub

    Private Sub txt_Couleur_cycle_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur_cycle.RightButtonClick
        Action_Ouvrir_ColorPicker(txt_Couleur_cycle)
    End Sub

    Private Sub txt_Couleur_manuelle_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur_manuelle.RightButtonClick
        Action_Ouvrir_ColorPicker(txt_Couleur_manuelle)
    End Sub

#End Region

#End Region

End Class
