''' <summary>
''' Lets the user edit the default times of the night, morning, afternoon and day shifts
''' ("factions") and their pauses, a maximum hour variation, and a switch that turns shift
''' management on. All of these live in the planning's system registry under the calendar chapter.
''' Controle_Charger reads each time as minutes since midnight into the date boxes while
''' _blnActionEnCours is raised, so the validators stand aside. Controle_Sauvegarder writes the time
''' of day of each box back as minutes. While the user edits, the non-empty ValidatingValue handlers
''' check a typed time against fixed hour bounds and the matching shift's start and end, colour a
''' rejected box salmon, cancel the entry and show a tooltip. Accepting a shift start copies it into
''' the previous shift's end, and accepting a pause start puts its end 20 minutes later.
''' </summary>
Public Class ctlConfigCalendrier
    Inherits ctlConfigBase

    ''' <summary>
    ''' True only between the start and end of Controle_Charger. While it is set, every non-empty
    ''' ValidatingValue handler returns before checking or changing any box. Stored values are
    ''' therefore taken as they stand, and no accepted start is copied over a stored end during
    ''' loading.
    ''' </summary>
    Private _blnActionEnCours As Boolean
    ''' <summary>
    ''' Single tooltip shared by all validation messages, shown on demand through f_Affiche_ToolTip.
    ''' </summary>
    Private _ToolTip As ToolTip


    ''' <summary>
    ''' Passes the bag to ctlConfigBase first, then lets the designer build the child controls that
    ''' the other methods use.
    ''' </summary>
    Public Sub New(ByRef p_obag As claBag)
        MyBase.New(p_obag)

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        ' Created here, after the child controls exist, so Controle_Initialiser and
        ' f_Affiche_ToolTip can use it.
        _ToolTip = New ToolTip

    End Sub

    ''' <summary>
    ''' Runs the base initialisation first, then sets the localisation code and the title of this
    ''' configuration page.
    ''' </summary>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        Me._strCode_Localisation = "_#2850"
        Me._strTitre = Bag.Local.getText(My.Resources.ID_RES, "_#2951", "Configuration des calendriers")

        ' Gives the four shift-start boxes and the eight pause boxes an empty tooltip text, so
        ' hovering shows nothing. Messages appear only when a validator calls f_Affiche_ToolTip.
        Me._ToolTip.SetToolTip(dte_Debut_Faction_Nuit, "")
        Me._ToolTip.SetToolTip(dte_Debut_Faction_Matin, "")
        Me._ToolTip.SetToolTip(dte_Debut_Faction_Apres_Midi, "")
        Me._ToolTip.SetToolTip(dte_Debut_Faction_Jour, "")
        Me._ToolTip.SetToolTip(dte_Debut_Pause_Nuit, "")
        Me._ToolTip.SetToolTip(dte_Debut_Pause_Matin, "")
        Me._ToolTip.SetToolTip(dte_Debut_Pause_Apres_Midi, "")
        Me._ToolTip.SetToolTip(dte_Debut_Pause_Jour, "")
        Me._ToolTip.SetToolTip(dte_Fin_Pause_Nuit, "")
        Me._ToolTip.SetToolTip(dte_Fin_Pause_Matin, "")
        Me._ToolTip.SetToolTip(dte_Fin_Pause_Apres_Midi, "")
        Me._ToolTip.SetToolTip(dte_Fin_Pause_Jour, "")

    End Sub

    ''' <summary>
    ''' Applies translated labels after the base localisation. The same keys are reused across the
    ''' four shifts, so changing one text changes all four rows.
    ''' </summary>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        Me.ln_Factions.Text = Bag.Local.getText(My.Resources.ID_RES, "_#2952", "Horaires par défaut des factions")

        Me.dte_Debut_Faction_Nuit.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2953", "Faction nuit")
        Me.dte_Debut_Faction_Matin.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2954", "Faction matin")
        Me.dte_Debut_Faction_Apres_Midi.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2955", "Faction après midi")
        Me.dte_Debut_Faction_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2956", "Faction jour")

        ' Every end box, for both shifts and pauses, shares text key _#0243. Its label reads as
        ' the link between a start box and its end box.
        Me.dte_Fin_Faction_Nuit.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")
        Me.dte_Fin_Faction_Matin.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")
        Me.dte_Fin_Faction_Apres_Midi.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")
        Me.dte_Fin_Faction_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")

        Me.dte_Debut_Pause_Nuit.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2957", "Pause de")
        Me.dte_Debut_Pause_Matin.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2957", "Pause de")
        Me.dte_Debut_Pause_Apres_Midi.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2957", "Pause de")
        Me.dte_Debut_Pause_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2957", "Pause de")

        Me.dte_Fin_Pause_Nuit.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")
        Me.dte_Fin_Pause_Matin.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")
        Me.dte_Fin_Pause_Apres_Midi.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")
        Me.dte_Fin_Pause_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#0243", "à")

        ' The label and unit of the variation box frame its number as a plus-or-minus hour
        ' allowance on shift start and end times. The value is saved under
        ' Variation_Maximale_Horaire_Faction.
        Me.txt_Variation.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2958", "Les horaires de début ou de fin de faction peuvent varier de +/-")
        Me.txt_Variation.LabelUnite = Bag.Local.getText(My.Resources.ID_RES, "_#2959", "h par rapport aux valeurs par défaut.")
        ' This initial label is replaced right away by Controle_Charger and by
        ' chk_Active_Faction_CheckChanged, depending on the checkbox state.
        Me.chk_Active_Faction.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2960", "Activer la gestion des factions")
    End Sub

    ''' <summary>
    ''' Fills every box from the registry and always returns True. The base call comes first, then
    ''' the whole load runs with _blnActionEnCours set, so no validator rejects or propagates a
    ''' stored value.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(_oPlanning)

        ' Must be raised before the first BoxDate assignment and lowered only after the last one.
        Me._blnActionEnCours = True
        ' Each stored time is an integer count of minutes since midnight, as written by
        ' Controle_Sauvegarder. CInt converts the registry value and f_ToDateTime turns it into a
        ' date, e.g. 1260 becomes MinDate plus 21 h. The sixteen reads follow the same key order
        ' as the sixteen writes on save.
        dte_Debut_Faction_Nuit.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Nuit)))
        dte_Debut_Faction_Matin.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Matin)))
        dte_Debut_Faction_Apres_Midi.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Apres_Midi)))
        dte_Debut_Faction_Jour.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Jour)))

        dte_Fin_Faction_Nuit.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Nuit)))
        dte_Fin_Faction_Matin.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Matin)))
        dte_Fin_Faction_Apres_Midi.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Apres_Midi)))
        dte_Fin_Faction_Jour.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Jour)))

        dte_Debut_Pause_Nuit.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Nuit)))
        dte_Debut_Pause_Matin.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Matin)))
        dte_Debut_Pause_Apres_Midi.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Apres_Midi)))
        dte_Debut_Pause_Jour.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Jour)))

        dte_Fin_Pause_Nuit.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Nuit)))
        dte_Fin_Pause_Matin.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Matin)))
        dte_Fin_Pause_Apres_Midi.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Apres_Midi)))
        dte_Fin_Pause_Jour.BoxDate = f_ToDateTime(CInt(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Jour)))

        ' The variation is assigned raw, with no conversion, and written back the same way on
        ' save.
        txt_Variation.Valeur = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Variation_Maximale_Horaire_Faction)
        ' The flag is stored as a Boolean on save and read back through CBool here.
        chk_Active_Faction.Checked = CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.FACTIONS_ACTIVEES))

        ' Assigning Checked raises CheckedChanged only when the value actually changes. This block
        ' therefore sets the panel and the label explicitly, so an unchanged flag still gets the
        ' right display. It must stay in step with chk_Active_Faction_CheckChanged.
        If chk_Active_Faction.Checked Then
            Me.pnl_Factions.Visible = True
            Me.dte_Debut_Faction_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2956", "Faction jour")
        Else
            Me.pnl_Factions.Visible = False
            dte_Debut_Faction_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2961", "Plage d'ouverture par défaut")
        End If

        ' Filter expression "FLAG_..._APRESMIDI OR FLAG_..._MATIN OR FLAG_..._NUIT" over the
        ' current, non-deleted JOUR_TYPE rows. It finds every day type that has at least one of
        ' the three shifts switched on.
        With _oPlanning.dsCalendrier.JOUR_TYPE.Select(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_APRESMIDI_ACTIVEColumn.ColumnName & " OR " & _oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_MATIN_ACTIVEColumn.ColumnName & " OR " & _oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_NUIT_ACTIVEColumn.ColumnName, "", DataViewRowState.CurrentRows)
            If .Length > 0 Then
                ' When any day type uses a shift, the checkbox is greyed out, so the stored
                ' setting cannot be changed from this page. With no such rows it keeps the enabled
                ' state it already had.
                Me.chk_Active_Faction.Enabled = False
            End If
        End With

        ' Reopens validation for user edits from this point on.
        Me._blnActionEnCours = False

        Return True
    End Function

    ''' <summary>
    ''' Writes every box back to the calendar registry dimension and always returns True. No
    ''' validation runs here; the boxes hold whatever the ValidatingValue handlers last accepted.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        ' Only the time of day is kept: f_ToTimeSpan drops the date part and TotalMinutes gives
        ' minutes since midnight. A pause end pushed past midnight by AddMinutes(20) is stored
        ' wrapped, e.g. 23:50 + 20 min = 00:10, saved as 10.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Nuit, f_ToTimeSpan(dte_Debut_Faction_Nuit.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Matin, f_ToTimeSpan(dte_Debut_Faction_Matin.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Apres_Midi, f_ToTimeSpan(dte_Debut_Faction_Apres_Midi.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Faction_Jour, f_ToTimeSpan(dte_Debut_Faction_Jour.BoxDate).TotalMinutes)

        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Nuit, f_ToTimeSpan(dte_Fin_Faction_Nuit.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Matin, f_ToTimeSpan(dte_Fin_Faction_Matin.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Apres_Midi, f_ToTimeSpan(dte_Fin_Faction_Apres_Midi.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Faction_Jour, f_ToTimeSpan(dte_Fin_Faction_Jour.BoxDate).TotalMinutes)

        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Nuit, f_ToTimeSpan(dte_Debut_Pause_Nuit.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Matin, f_ToTimeSpan(dte_Debut_Pause_Matin.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Apres_Midi, f_ToTimeSpan(dte_Debut_Pause_Apres_Midi.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Debut_Pause_Jour, f_ToTimeSpan(dte_Debut_Pause_Jour.BoxDate).TotalMinutes)

        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Nuit, f_ToTimeSpan(dte_Fin_Pause_Nuit.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Matin, f_ToTimeSpan(dte_Fin_Pause_Matin.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Apres_Midi, f_ToTimeSpan(dte_Fin_Pause_Apres_Midi.BoxDate).TotalMinutes)
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Fin_Pause_Jour, f_ToTimeSpan(dte_Fin_Pause_Jour.BoxDate).TotalMinutes)

        ' Saved exactly as read, with no range check on the variation.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.Variation_Maximale_Horaire_Faction, txt_Variation.Valeur)
        ' Stored as a Boolean; Controle_Charger reads it back with CBool.
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.eCalendrier, eSousChapitreSysRegistre_General.Dimension_Calendrier, ecleSysRegistre_Calendrier.FACTIONS_ACTIVEES, chk_Active_Faction.Checked)

        Return True
    End Function

    ''' <summary>
    ''' Shows the message next to the given control for 4000 ms through the shared tooltip.
    ''' </summary>
    Private Sub f_Affiche_ToolTip(ByRef p_Ctrl As Control, ByVal p_Message As String)
        Me._ToolTip.Show(p_Message, p_Ctrl, 4000)
    End Sub

    ''' <summary>
    ''' Keeps hours, minutes and seconds and discards the date. Values from boxes on different days
    ''' therefore compare as plain times of day, e.g. 19:30 gives TotalMinutes 1170.
    ''' </summary>
    Private Function f_ToTimeSpan(ByVal p_Dte As DateTime) As TimeSpan
        f_ToTimeSpan = New TimeSpan(p_Dte.Hour, p_Dte.Minute, p_Dte.Second)
    End Function

    ''' <summary>
    ''' Turns a stored minute count back into a date for a box. Every box, not only the afternoon
    ''' one, takes dte_Debut_Faction_Apres_Midi.MinDate as its base. Any date part this adds is
    ''' dropped again by f_ToTimeSpan when saving.
    ''' </summary>
    Private Function f_ToDateTime(ByVal p_Minutes As Integer) As DateTime
        ' Minute counts above 1440 or below zero simply roll the date forward or back; only the
        ' resulting time of day matters to the other methods.
        f_ToDateTime = dte_Debut_Faction_Apres_Midi.MinDate
        f_ToDateTime = f_ToDateTime.AddMinutes(p_Minutes)
    End Function

    ''' <summary>
    ''' Minutes since midnight, with a morning time counted on the next day when the night shift
    ''' starts in the evening, so times on both sides of midnight compare in order.
    ''' </summary>
    Private Function f_MinutesNuit(ByVal p_Valeur As TimeSpan, ByVal p_DebutFaction As TimeSpan) As Double
        f_MinutesNuit = p_Valeur.TotalMinutes
        ' The 1020 (17:00) and 720 (12:00) thresholds set the shift split. With a start at 21:00
        ' (1260), 02:00 (120) becomes 1560 and an end at 06:00 becomes 1800, while 23:00 stays
        ' 1380. Ordered that way, 23:00 comes before 02:00, which comes before 06:00. With a start
        ' at 17:00 or earlier, nothing is shifted.
        If p_DebutFaction.TotalMinutes > 1020 AndAlso p_Valeur.TotalMinutes <= 720 Then
            f_MinutesNuit = f_MinutesNuit + 1440
        End If
    End Function

    ''' <summary>
    ''' Validates the night shift start and, on success, copies it into the afternoon shift end, so
    ''' the afternoon ends when the night begins.
    ''' </summary>
    Private Sub dte_Debut_Faction_Nuit_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        dblValeur = f_ToTimeSpan(e.Value)

        ' The value is converted before this check, but nothing is tested or changed while
        ' Controle_Charger is running.
        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' Only 00:00 or 19:00 through 23:59 are allowed. For example, 18:59 (1139) is rejected,
        ' while 19:00 (1140) and 00:00 (0) are accepted.
        If (dblValeur.TotalMinutes > 0 AndAlso dblValeur.TotalMinutes < 1140) Then
            Me.dte_Debut_Faction_Nuit.BoxBackColor = Color.LightSalmon
            e.Cancel = True
            Me.f_Affiche_ToolTip(dte_Debut_Faction_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2962", "L'heure saisie ne peu pas être comprise entre 0:00 h et 19:00 h."))
        Else
            Me.dte_Debut_Faction_Nuit.BoxBackColor = Color.White
            ' Because this copy happens only on acceptance, a rejected value never reaches the
            ' afternoon end box.
            Me.dte_Fin_Faction_Apres_Midi.BoxDate = e.Value
        End If
    End Sub

    ''' <summary>
    ''' Validates the morning shift start and, on success, copies it into the night shift end, so
    ''' the night ends when the morning begins.
    ''' </summary>
    Private Sub dte_Debut_Faction_Matin_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        dblValeur = f_ToTimeSpan(e.Value)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' Accepts 00:01 through 11:59. For example, 00:00 and 12:00 (720) are both rejected.
        If dblValeur.TotalMinutes >= 720 OrElse dblValeur.TotalMinutes = 0 Then
            Me.dte_Debut_Faction_Matin.BoxBackColor = Color.LightSalmon
            e.Cancel = True
            Me.f_Affiche_ToolTip(dte_Debut_Faction_Matin, Bag.Local.getText(My.Resources.ID_RES, "_#2963", "L'heure saisie ne peu pas être comprise entre 12:00 h et 24:00 h."))
        Else
            Me.dte_Debut_Faction_Matin.BoxBackColor = Color.White
            Me.dte_Fin_Faction_Nuit.BoxDate = e.Value
        End If
    End Sub

    ''' <summary>
    ''' Validates the afternoon shift start and, on success, copies it into the morning shift end.
    ''' </summary>
    Private Sub dte_Debut_Faction_Apres_Midi_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        dblValeur = f_ToTimeSpan(e.Value)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' Accepts 12:00 (720) through 23:59. Together with the two handlers above, the three
        ' starts chain night to morning to afternoon to night.
        If dblValeur.TotalMinutes < 720 Then
            Me.dte_Debut_Faction_Apres_Midi.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Debut_Faction_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2964", "L'heure saisie doit être comprise entre 12:00 h et 24:00 h."))
        Else
            Me.dte_Debut_Faction_Apres_Midi.BoxBackColor = Color.White
            Me.dte_Fin_Faction_Matin.BoxDate = e.Value
        End If
    End Sub

    Private Sub dte_Debut_Faction_Jour_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)

    End Sub

    ''' <summary>
    ''' Checks a night pause start against the night shift's start and end, both read before the
    ''' _blnActionEnCours test. On success it proposes a pause end 20 minutes later.
    ''' </summary>
    Private Sub dte_Debut_Pause_Nuit_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)

        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Nuit.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Nuit.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If


        ' Above 19:00 the pause is taken to lie on the start side of midnight, so it must not come
        ' before the shift start. At or below 19:00 the pause is checked against both ends when the
        ' shift starts at 00:00, and otherwise must lie past midnight, before the shift end, unless
        ' it is the shift start itself (a shift starting at 19:00).
        If dblValeur.TotalMinutes > 1140 Then
            If dblValeur < dblDebutFaction Then
                Me.dte_Debut_Pause_Nuit.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Debut_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2965", "L'heure saisie ne peut pas être supérieure à l'heure de début de faction."))
                Exit Sub
            End If
        ElseIf dblDebutFaction.TotalMinutes = 0 Then
            ' With a shift from 00:00 to 06:00, a pause start of 03:00 passes, while 00:00 and
            ' 06:00 are both rejected.
            If dblValeur <= dblDebutFaction OrElse dblValeur >= dblFinFaction Then
                e.Cancel = True
                Me.dte_Debut_Pause_Nuit.BoxBackColor = Color.LightSalmon

                Me.f_Affiche_ToolTip(dte_Debut_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                Exit Sub
            End If
        ElseIf dblValeur >= dblFinFaction AndAlso dblValeur < dblDebutFaction Then
            e.Cancel = True
            Me.dte_Debut_Pause_Nuit.BoxBackColor = Color.LightSalmon

            Me.f_Affiche_ToolTip(dte_Debut_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
            Exit Sub
        End If

        Me.dte_Debut_Pause_Nuit.BoxBackColor = Color.White
        ' Only this box is changed on success; the new end is not validated here. If 20 minutes
        ' crosses midnight the date advances, and only the wrapped time of day is saved.
        Me.dte_Fin_Pause_Nuit.BoxDate = CType(e.Value, Date).AddMinutes(20)
    End Sub

    ''' <summary>
    ''' Checks a morning pause start against the morning shift and, on success, proposes an end 20
    ''' minutes later.
    ''' </summary>
    Private Sub dte_Debut_Pause_Matin_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Matin.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Matin.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' The bounds apply only when the stored morning start is before 12:00; otherwise any value
        ' is accepted. Both bounds are inclusive: with a shift from 06:00 to 14:00, 06:00 and
        ' 14:00 pass while 05:59 and 14:01 fail.
        If dblDebutFaction.TotalMinutes < 720 Then
            If dblValeur < dblDebutFaction Then
                Me.dte_Debut_Pause_Matin.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Debut_Pause_Matin, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                Exit Sub
            End If

            If dblValeur > dblFinFaction Then
                Me.dte_Debut_Pause_Matin.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Debut_Pause_Matin, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                Exit Sub
            End If
        End If

        Me.dte_Debut_Pause_Matin.BoxBackColor = Color.White
        Me.dte_Fin_Pause_Matin.BoxDate = CType(e.Value, Date).AddMinutes(20)
    End Sub

    ''' <summary>
    ''' Checks an afternoon pause start against the afternoon shift and, on success, proposes an end
    ''' 20 minutes later.
    ''' </summary>
    Private Sub dte_Debut_Pause_Apres_Midi_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Apres_Midi.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Apres_Midi.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' This test holds for any afternoon start from 12:00, so a shift starting exactly at 12:00
        ' is checked too.
        If dblDebutFaction.TotalMinutes >= 720 Then
            ' Inclusive bounds, as for the morning pause: a value equal to the shift start or end
            ' is accepted.
            If dblValeur < dblDebutFaction Then
                Me.dte_Debut_Pause_Apres_Midi.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Debut_Pause_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                Exit Sub
            End If

            If dblValeur > dblFinFaction Then
                Me.dte_Debut_Pause_Apres_Midi.BoxBackColor = Color.LightSalmon
                e.Cancel = True
                Me.f_Affiche_ToolTip(dte_Debut_Pause_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                Exit Sub
            End If
        End If

        Me.dte_Debut_Pause_Apres_Midi.BoxBackColor = Color.White
        Me.dte_Fin_Pause_Apres_Midi.BoxDate = CType(e.Value, Date).AddMinutes(20)
    End Sub

    ''' <summary>
    ''' Checks a day pause start against the day shift. Unlike the morning and afternoon pauses, the
    ''' bounds are exclusive.
    ''' </summary>
    Private Sub dte_Debut_Pause_Jour_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Jour.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Jour.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' With a shift from 08:00 to 17:00, 08:00 is rejected here, 17:00 by the next test, and
        ' 12:00 passes, giving a proposed end of 12:20.
        If dblValeur <= dblDebutFaction Then
            Me.dte_Debut_Pause_Jour.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Debut_Pause_Jour, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
            Exit Sub
        End If

        If dblValeur >= dblFinFaction Then
            Me.dte_Debut_Pause_Jour.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Debut_Pause_Jour, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        Else
            Me.dte_Debut_Pause_Jour.BoxBackColor = Color.White
            Me.dte_Fin_Pause_Jour.BoxDate = CType(e.Value, Date).AddMinutes(20)
        End If
    End Sub

    ''' <summary>
    ''' Checks a night pause end, which may lie on either side of midnight. It reads the shift start
    ''' and end and the pause start before the _blnActionEnCours test. Unlike the start handlers, it
    ''' changes no other box.
    ''' </summary>
    Private Sub dte_Fin_Pause_Nuit_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan
        Dim dblDebutPause As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Nuit.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Nuit.BoxDate)
        dblDebutPause = f_ToTimeSpan(Me.dte_Debut_Pause_Nuit.BoxDate)


        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' A night pause may end at 12:00 or earlier, or in the evening part of a shift crossing
        ' midnight, after its start.
        If dblValeur.TotalMinutes > 720 AndAlso Not (dblDebutFaction.TotalMinutes > 1020 AndAlso dblValeur > dblDebutFaction) Then
            Me.dte_Fin_Pause_Nuit.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            ' This branch covers any end after 12:00 that is not later than an evening shift
            ' start. With a start at 21:00, for example, 20:00 is rejected here.
            Me.f_Affiche_ToolTip(dte_Fin_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2967", "L'heure saisie doit être inférieure à 12h00"))
        Else
            If dblDebutFaction.TotalMinutes > 1020 Then
                If dblValeur.TotalMinutes > 1020 AndAlso dblValeur <= dblDebutFaction Then
                    Me.dte_Fin_Pause_Nuit.BoxBackColor = Color.LightSalmon
                    e.Cancel = True

                    Me.f_Affiche_ToolTip(dte_Fin_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                    Exit Sub
                End If
            ElseIf dblValeur <= dblDebutFaction Then
                Me.dte_Fin_Pause_Nuit.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Fin_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
                Exit Sub
            End If

            ' f_MinutesNuit puts ends past midnight after evening times. With a shift from 21:00
            ' to 06:00 and a pause start of 23:50 (1430), an end of 00:10 becomes 1450: it is past
            ' the pause start and below the shift end of 1800, so it is accepted.
            If f_MinutesNuit(dblValeur, dblDebutFaction) >= f_MinutesNuit(dblFinFaction, dblDebutFaction) Then
                Me.dte_Fin_Pause_Nuit.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Fin_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
            ElseIf f_MinutesNuit(dblValeur, dblDebutFaction) <= f_MinutesNuit(dblDebutPause, dblDebutFaction) Then
                Me.dte_Fin_Pause_Nuit.BoxBackColor = Color.LightSalmon
                e.Cancel = True

                Me.f_Affiche_ToolTip(dte_Fin_Pause_Nuit, Bag.Local.getText(My.Resources.ID_RES, "_#2968", "L'heure saisie ne peut pas inférieure à la date de début de la pause."))
            Else
                Me.dte_Fin_Pause_Nuit.BoxBackColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks a morning pause end. The three tests run in order, so only the first failure's
    ''' message is shown.
    ''' </summary>
    Private Sub dte_Fin_Pause_Matin_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan
        Dim dblDebutPause As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Matin.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Matin.BoxDate)
        dblDebutPause = f_ToTimeSpan(Me.dte_Debut_Pause_Matin.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' Strict bounds: with a shift from 06:00 to 14:00 and a pause start of 10:00, 06:00, 14:00
        ' and 10:00 are all rejected, while 10:20 passes.
        If dblValeur <= dblDebutFaction Then
            Me.dte_Fin_Pause_Matin.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Matin, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        ElseIf dblValeur >= dblFinFaction Then
            Me.dte_Fin_Pause_Matin.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Matin, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        ElseIf dblValeur <= dblDebutPause Then
            Me.dte_Fin_Pause_Matin.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Matin, Bag.Local.getText(My.Resources.ID_RES, "_#2968", "L'heure saisie ne peut pas inférieure à la date de début de la pause."))
        Else
            Me.dte_Fin_Pause_Matin.BoxBackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Checks an afternoon pause end, first against noon and then against the shift and the pause
    ''' start, in that order.
    ''' </summary>
    Private Sub dte_Fin_Pause_Apres_Midi_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan
        Dim dblDebutPause As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Apres_Midi.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Apres_Midi.BoxDate)
        dblDebutPause = f_ToTimeSpan(Me.dte_Debut_Pause_Apres_Midi.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' Any end at or before 12:00 is rejected with its own message before the shift bounds are
        ' compared.
        If dblValeur.TotalMinutes <= 720 Then
            Me.dte_Fin_Pause_Apres_Midi.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2969", "L'heure saisie ne peut pas être inférieure à 12h00."))
        ElseIf dblValeur <= dblDebutFaction Then
            Me.dte_Fin_Pause_Apres_Midi.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        ElseIf dblValeur >= dblFinFaction Then
            Me.dte_Fin_Pause_Apres_Midi.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        ElseIf dblValeur <= dblDebutPause Then
            Me.dte_Fin_Pause_Apres_Midi.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Apres_Midi, Bag.Local.getText(My.Resources.ID_RES, "_#2968", "L'heure saisie ne peut pas inférieure à la date de début de la pause."))
        Else
            Me.dte_Fin_Pause_Apres_Midi.BoxBackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Checks a day pause end with the same strict order as the morning one: after the shift start,
    ''' before the shift end, after the pause start.
    ''' </summary>
    Private Sub dte_Fin_Pause_Jour_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)
        Dim dblValeur As TimeSpan
        Dim dblDebutFaction As TimeSpan
        Dim dblFinFaction As TimeSpan
        Dim dblDebutPause As TimeSpan

        dblValeur = f_ToTimeSpan(e.Value)
        dblDebutFaction = f_ToTimeSpan(Me.dte_Debut_Faction_Jour.BoxDate)
        dblFinFaction = f_ToTimeSpan(Me.dte_Fin_Faction_Jour.BoxDate)
        dblDebutPause = f_ToTimeSpan(Me.dte_Debut_Pause_Jour.BoxDate)

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        ' With a shift from 08:00 to 17:00 and a pause start of 12:00, 12:00 is rejected by the
        ' pause test, while 12:20 passes.
        If dblValeur <= dblDebutFaction Then
            Me.dte_Fin_Pause_Jour.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Jour, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        ElseIf dblValeur >= dblFinFaction Then
            Me.dte_Fin_Pause_Jour.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Jour, Bag.Local.getText(My.Resources.ID_RES, "_#2966", "L'heure saisie doit être comprise entre le début et la fin de faction."))
        ElseIf dblValeur <= dblDebutPause Then
            Me.dte_Fin_Pause_Jour.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Fin_Pause_Jour, Bag.Local.getText(My.Resources.ID_RES, "_#2968", "L'heure saisie ne peut pas inférieure à la date de début de la pause."))
        Else
            Me.dte_Fin_Pause_Jour.BoxBackColor = Color.White
        End If

    End Sub

    Private Sub txt_Variation_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs)

    End Sub

    ''' <summary>
    ''' Fires on every change of Checked, including the assignment made in Controle_Charger; it does
    ''' not consult _blnActionEnCours.
    ''' </summary>
    Private Sub chk_Active_Faction_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Active_Faction.CheckedChanged
        ' Same rule as in Controle_Charger: the shift panel is shown only when shifts are on.
        ' Otherwise the day-start box is relabelled as the default opening range.
        If Me.chk_Active_Faction.Checked Then
            Me.pnl_Factions.Visible = True
            Me.dte_Debut_Faction_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2956", "Faction jour")
        Else
            Me.pnl_Factions.Visible = False
            Me.dte_Debut_Faction_Jour.LabelText = Bag.Local.getText(My.Resources.ID_RES, "_#2961", "Plage d'ouverture par défaut")
        End If

    End Sub

End Class
