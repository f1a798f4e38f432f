' A user control for editing one day's faction hours: a start, an end and up to four optional
' pauses, each held in a date box and backed by a claAppGestionDetailJour object.
' Controle_Configurer must run first, because it stores the shared references that every later
' method reads, then loads the boxes and lays out and localises the control. Each edit goes
' through a ValidatingValue handler. The handler checks the new time against the faction bounds
' and the neighbouring pauses, using night rules around CONST_H_D_NUIT and CONST_H_F_NUIT when the
' faction is Nuit, and writes an accepted value straight into the management object.
' Controle_Sauvegarde copies every box back, Controler_Modifier reports whether any box differs,
' and Controle_Valider re-runs the checks in order. Pause controls are looked up by name suffix 1
' to 4, and each control's Tag must hold its pause number.
Imports CalreVo.Controls

Public Class ctlDetailJourType

    'EVENTS
    Public Event Agencer(ByRef sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised only after a new start time has passed validation, been stored and been shown, and
    ''' after the duration label has been recomputed.
    ''' </summary>
    Public Event Changement_Date_Debut(ByRef sender As Object, ByVal e As System.EventArgs)
    Public Event Changement_Date_Fin(ByRef sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Source and target of every time and pause flag shown here. It is set by Controle_Configurer
    ''' and cleared by Controle_Detruire.
    ''' </summary>
    Private _claGestionDetail As claAppGestionDetailJour
    ''' <summary>
    ''' Supplies localised text through Local.GetText, with a resource id, a text key, a default
    ''' text and the substitution arguments.
    ''' </summary>
    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Private _ToolTip As New ToolTip
    Private CONST_H_D_NUIT As TimeSpan 'Heure de debut de plage de nuit
    Private CONST_H_F_NUIT As TimeSpan 'Heure de fin de plage de nuit
    ''' <summary>
    ''' Upper bound, exclusive, of the evening range tested when validating a night faction's start
    ''' time.
    ''' </summary>
    Private w_refMinuit As TimeSpan
    ''' <summary>
    ''' Lower bound, exclusive, of the morning range tested when validating a night faction's end
    ''' time.
    ''' </summary>
    Private w_refZero As TimeSpan
    ''' <summary>
    ''' Drives the ReadOnly state of every date box and the Enabled state of every checkbox in
    ''' Controle_Agencer.
    ''' </summary>
    Private _blnReadOnly As Boolean


#Region "Propriétés"

    ''' <summary>
    ''' Exposes the same management object that Controle_Configurer received; it returns Nothing
    ''' after Controle_Detruire.
    ''' </summary>
    Public ReadOnly Property ClasseGestion() As claAppGestionDetailJour
        Get
            Return _claGestionDetail
        End Get
    End Property


    ''' <summary>
    ''' p_IntPause selects the box dte_Pause_Debut_N. A pause time is stored as an offset from the
    ''' box's MinDate. For example, a value of 01:30 becomes MinDate plus 90 minutes, and the getter
    ''' returns BoxDate minus MinDate. A pause number with no matching control is ignored by the
    ''' setter and read as zero by the getter.
    ''' </summary>
    Public Property Debut_Pause(ByVal p_IntPause As Integer) As TimeSpan
        'Les heures de pause sont considerees comme des entiers
        'L'année, le mois, le jour ne veulent rien dire
        Set(ByVal Value As TimeSpan)
            Dim l_CtlDate As VSDateTimeBox
            l_CtlDate = CType(grp_Pause.Controls("dte_Pause_Debut_" & p_IntPause), VSDateTimeBox)
            If Not l_CtlDate Is Nothing Then
                ' Only whole minutes survive, because the offset is rebuilt from TotalMinutes;
                ' seconds become a fraction of a minute.
                l_CtlDate.BoxDate = l_CtlDate.MinDate.AddMinutes(Value.TotalMinutes)
            End If
        End Set
        Get
            Dim l_CtlDate As VSDateTimeBox
            l_CtlDate = CType(grp_Pause.Controls("dte_Pause_Debut_" & p_IntPause), VSDateTimeBox)
            If Not l_CtlDate Is Nothing Then
                ' The difference includes whole days, so a box moved past MinDate's day returns
                ' more than 24 hours.
                Return l_CtlDate.BoxDate.Subtract(l_CtlDate.MinDate)
            Else
                Return New TimeSpan(0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mirrors Debut_Pause for the end box dte_Pause_Fin_N, with the same MinDate offset and the
    ''' same zero result when no control matches.
    ''' </summary>
    Public Property Fin_Pause(ByVal p_IntPause As Integer) As TimeSpan
        Set(ByVal Value As TimeSpan)
            Dim l_CtlDate As VSDateTimeBox
            l_CtlDate = CType(grp_Pause.Controls("dte_Pause_Fin_" & p_IntPause), VSDateTimeBox)
            If Not l_CtlDate Is Nothing Then
                l_CtlDate.BoxDate = l_CtlDate.MinDate.AddMinutes(Value.TotalMinutes)
            End If
        End Set
        Get
            Dim l_CtlDate As VSDateTimeBox
            l_CtlDate = CType(grp_Pause.Controls("dte_Pause_Fin_" & p_IntPause), VSDateTimeBox)
            If Not l_CtlDate Is Nothing Then
                Return l_CtlDate.BoxDate.Subtract(l_CtlDate.MinDate)
            Else
                Return New TimeSpan(0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Setting the value re-runs Controle_Agencer at once, so the boxes and checkboxes pick up the
    ''' new state without any further call.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean
        Set(ByVal Value As Boolean)
            _blnReadOnly = Value
            Controle_Agencer()
        End Set
        Get
            Return _blnReadOnly
        End Get
    End Property


#End Region

#Region "Constructeur"

    ''' <summary>
    ''' The order matters. The references are stored first because Controle_Initialiser,
    ''' Controle_Agencer and Controle_Localiser all read them, and the boxes are filled before the
    ''' layout reads checkbox visibility.
    ''' </summary>
    Public Sub Controle_Configurer(ByRef p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning, _
                                        ByRef p_ClasseGestion As claAppGestionDetailJour _
                                        )
        Dim l_msg As String
        Dim l_ToolTip As ToolTip

        _oBag = p_oBag
        _oPlanning = p_oPlanning
        _claGestionDetail = p_ClasseGestion

        Controle_Initialiser()
        Controle_Agencer()
        Controle_Localiser()

        l_ToolTip = _ToolTip
        ' Clears every tooltip held by the shared _ToolTip before the date boxes are registered
        ' again with an empty text.
        l_ToolTip.RemoveAll()
        l_msg = String.Empty

        l_ToolTip.SetToolTip(dte_Debut_Faction, l_msg)
        l_ToolTip.SetToolTip(dte_Fin_Faction, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Debut_1, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Debut_2, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Debut_3, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Debut_4, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Fin_1, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Fin_2, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Fin_3, l_msg)
        l_ToolTip.SetToolTip(dte_Pause_Fin_4, l_msg)

    End Sub

#End Region

#Region "Initialisation"

    ' #ModeDev
    ' [>Controle_Initialiser]
    Public Sub Controle_Initialiser()
        ' Fills the faction boxes, computes the duration label, then shows or hides each pause.
        ' f_Affiche_Plage_Pause runs before the pause times are assigned because it overwrites the
        ' pause start box with the previous pause end or the faction start; assigning Debut_Pause
        ' afterwards keeps the stored value.
        Dim l_ts As TimeSpan

        ' The stored TimeSpan's ticks are added to MinDate, so 08:00 shows as MinDate plus 8
        ' hours.
        dte_Debut_Faction.BoxDate = dte_Debut_Faction.MinDate.AddTicks(_claGestionDetail.DP_HEURE_DEBUT_FACTION.Ticks)
        dte_Fin_Faction.BoxDate = dte_Fin_Faction.MinDate.AddTicks(_claGestionDetail.DP_HEURE_FIN_FACTION.Ticks)

        ' Needs both faction boxes already filled, since it reads them rather than the management
        ' object.
        f_Calcul_Duree_Faction()

        'Pause 1
        ' ---
        If _claGestionDetail.Enregistrement.FLAG_PAUSE_1_ACTIVE Then
            f_Affiche_Plage_Pause(1, True)
            ' Setting Checked raises CheckedChanged, which shows the pause again and calls
            ' Controle_Agencer.
            chk_Pause_1.Checked = True
            Debut_Pause(1) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_1
            Fin_Pause(1) = _claGestionDetail.DP_HEURE_FIN_PAUSE_1
        Else
            f_Affiche_Plage_Pause(1, False)
        End If

        'Pause 2
        ' ---
        If _claGestionDetail.Enregistrement.FLAG_PAUSE_2_ACTIVE Then
            f_Affiche_Plage_Pause(2, True)
            chk_Pause_2.Checked = True
            Debut_Pause(2) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_2
            Fin_Pause(2) = _claGestionDetail.DP_HEURE_FIN_PAUSE_2
        Else
            f_Affiche_Plage_Pause(2, False)
        End If

        'Pause 3
        ' ---
        If _claGestionDetail.Enregistrement.FLAG_PAUSE_3_ACTIVE Then
            f_Affiche_Plage_Pause(3, True)
            chk_Pause_3.Checked = True
            Debut_Pause(3) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_3
            Fin_Pause(3) = _claGestionDetail.DP_HEURE_FIN_PAUSE_3
        Else
            f_Affiche_Plage_Pause(3, False)
        End If

        'Pause 4
        ' ---
        If _claGestionDetail.Enregistrement.FLAG_PAUSE_4_ACTIVE Then
            f_Affiche_Plage_Pause(4, True)
            chk_Pause_4.Checked = True
            Debut_Pause(4) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_4
            Fin_Pause(4) = _claGestionDetail.DP_HEURE_FIN_PAUSE_4
        Else
            f_Affiche_Plage_Pause(4, False)
        End If

    End Sub

#End Region

#Region "Sauvegarde"

    ' #ModeDev
    ' [>Controle_Sauvegarde]
    Public Sub Controle_Sauvegarde()

        ' f_ToTimeSpan keeps only the hours, minutes and seconds, so the date part of each box is
        ' dropped.
        _claGestionDetail.DP_HEURE_DEBUT_FACTION = f_ToTimeSpan(dte_Debut_Faction.BoxDate)
        _claGestionDetail.DP_HEURE_FIN_FACTION = f_ToTimeSpan(dte_Fin_Faction.BoxDate)

        'Pause 1
        ' ---
        If chk_Pause_1.Checked Then
            ' For a checked pause the flag and both times are copied from the boxes.
            _claGestionDetail.Enregistrement.FLAG_PAUSE_1_ACTIVE = True
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_1 = f_ToTimeSpan(dte_Pause_Debut_1.BoxDate)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_1 = f_ToTimeSpan(dte_Pause_Fin_1.BoxDate)
        Else
            _claGestionDetail.Enregistrement.FLAG_PAUSE_1_ACTIVE = False
            ' An unchecked pause is stored with both times at 00:00:00, since Date.MinValue is
            ' midnight.
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_1 = f_ToTimeSpan(Date.MinValue)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_1 = f_ToTimeSpan(Date.MinValue)
        End If

        'Pause 2
        ' ---
        If chk_Pause_2.Checked Then
            _claGestionDetail.Enregistrement.FLAG_PAUSE_2_ACTIVE = True
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_2 = f_ToTimeSpan(dte_Pause_Debut_2.BoxDate)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_2 = f_ToTimeSpan(dte_Pause_Fin_2.BoxDate)
        Else
            _claGestionDetail.Enregistrement.FLAG_PAUSE_2_ACTIVE = False
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_2 = f_ToTimeSpan(Date.MinValue)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_2 = f_ToTimeSpan(Date.MinValue)
        End If

        'Pause 3
        ' ---
        If chk_Pause_3.Checked Then
            _claGestionDetail.Enregistrement.FLAG_PAUSE_3_ACTIVE = True
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_3 = f_ToTimeSpan(dte_Pause_Debut_3.BoxDate)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_3 = f_ToTimeSpan(dte_Pause_Fin_3.BoxDate)
        Else
            _claGestionDetail.Enregistrement.FLAG_PAUSE_3_ACTIVE = False
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_3 = f_ToTimeSpan(Date.MinValue)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_3 = f_ToTimeSpan(Date.MinValue)
        End If

        'Pause 4
        ' ---
        If chk_Pause_4.Checked Then
            _claGestionDetail.Enregistrement.FLAG_PAUSE_4_ACTIVE = True
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_4 = f_ToTimeSpan(dte_Pause_Debut_4.BoxDate)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_4 = f_ToTimeSpan(dte_Pause_Fin_4.BoxDate)
        Else
            _claGestionDetail.Enregistrement.FLAG_PAUSE_4_ACTIVE = False
            _claGestionDetail.DP_HEURE_DEBUT_PAUSE_4 = f_ToTimeSpan(Date.MinValue)
            _claGestionDetail.DP_HEURE_FIN_PAUSE_4 = f_ToTimeSpan(Date.MinValue)
        End If

    End Sub

#End Region

#Region "Localisation"

    Public Sub Controle_Localiser()

        ' Picks the faction title. A faction value other than the four listed leaves the label
        ' text unchanged.
        Select Case _claGestionDetail.Enregistrement.FACTION

            Case DirectPlanning.eFaction.Journée
                'use detailed factions
                If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.AffichageOptions, ecleSysRegistre_Calendrier.AffichageFactionDetail)) Then
                    ' Chosen when the registry display option converts to True through CBool;
                    ' otherwise the plain time-range title is used.
                    lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2970", "Faction de jour", New String() {})
                Else
                    lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2971", "Plage horaire", New String() {})
                End If
            Case DirectPlanning.eFaction.Nuit
                lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2972", "Faction de nuit", New String() {})

            Case DirectPlanning.eFaction.Matin
                lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2973", "Faction du matin", New String() {})


            Case DirectPlanning.eFaction.ApresMidi
                lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2974", "Faction de l'après-midi", New String() {})

        End Select

        dte_Debut_Faction.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0242", "de", New String() {})
        dte_Fin_Faction.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à", New String() {})

        Dim l_CtlDteDebutPause As VSDateTimeBox
        Dim l_CtlDteFinPause As VSDateTimeBox
        Dim i As Byte
        ' Labels the start and end box of each pause with the same "from" and "to" texts used for
        ' the faction boxes; a missing box is skipped.
        For i = 1 To 4
            l_CtlDteDebutPause = CType(grp_Pause.Controls("dte_Pause_Debut_" & i), VSDateTimeBox)
            l_CtlDteFinPause = CType(grp_Pause.Controls("dte_Pause_Fin_" & i), VSDateTimeBox)
            If Not l_CtlDteDebutPause Is Nothing Then
                l_CtlDteDebutPause.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0242", "de", New String() {})
            End If
            If Not l_CtlDteFinPause Is Nothing Then
                l_CtlDteFinPause.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à", New String() {})
            End If
        Next
    End Sub

#End Region

#Region "Agencement"

    ' #ModeDev
    ' [>Controle_Detruire]
    Public Sub Controle_Detruire()

        ' Once the reference is cleared, methods that read _claGestionDetail need
        ' Controle_Configurer again before they are called.
        If Not _claGestionDetail Is Nothing Then
            _claGestionDetail = Nothing
        End If
    End Sub

    ' #ModeDev
    ' [>Controle_Agencer]
    Public Sub Controle_Agencer()

        ' Sets the read-only and enabled states, sizes the group and the control from the deepest
        ' visible pause checkbox, raises Agencer, and then resumes layout.
        Dim iIntervalleBas As Integer = 15


        'Suspendre la mise a jour de la disposition
        SuspendLayout()

        'propriétés communes
        dte_Debut_Faction.ReadOnly = _blnReadOnly
        dte_Fin_Faction.ReadOnly = _blnReadOnly
        dte_Pause_Debut_1.ReadOnly = _blnReadOnly
        dte_Pause_Debut_2.ReadOnly = _blnReadOnly
        dte_Pause_Debut_3.ReadOnly = _blnReadOnly
        dte_Pause_Debut_4.ReadOnly = _blnReadOnly
        dte_Pause_Fin_1.ReadOnly = _blnReadOnly
        dte_Pause_Fin_2.ReadOnly = _blnReadOnly
        dte_Pause_Fin_3.ReadOnly = _blnReadOnly
        dte_Pause_Fin_4.ReadOnly = _blnReadOnly

        ' The checkboxes are disabled when read-only; otherwise only the last checked pause can be
        ' unchecked.
        If _blnReadOnly Then
            chk_Pause_1.Enabled = False
            chk_Pause_2.Enabled = False
            chk_Pause_3.Enabled = False
            chk_Pause_4.Enabled = False
        Else
            chk_Pause_1.Enabled = Not chk_Pause_2.Checked
            chk_Pause_2.Enabled = Not chk_Pause_3.Checked
            chk_Pause_3.Enabled = Not chk_Pause_4.Checked
            chk_Pause_4.Enabled = True
        End If


        ' A checkbox is visible once the pause before it is shown, so the deepest visible one sets
        ' the size. For example, pauses 1 and 2 checked make chk_Pause_3 visible, which gives a
        ' group height of 105 and a control height of 140.
        If chk_Pause_4.Visible Then
            grp_Pause.Height = 130
            Me.Height = 165
        ElseIf chk_Pause_3.Visible Then
            grp_Pause.Height = 105
            Me.Height = 140
        ElseIf chk_Pause_2.Visible Then
            grp_Pause.Height = 80
            Me.Height = 115
        ElseIf chk_Pause_1.Visible Then
            grp_Pause.Height = 55
            Me.Height = 95
        End If

        RaiseEvent Agencer(Me, New System.EventArgs)

        'Reprendre la mise a jour de la disposition et forcer la mise
        'a jour de la disposition
        ResumeLayout()

    End Sub

#End Region

#Region "Business Layer"

    ''' <summary>
    ''' Returns True at the first difference between the management object and the boxes. The
    ''' faction times come first, then pauses 1 to 4. A pause's times are compared only when its
    ''' stored flag is set and the checkbox agrees with it.
    ''' </summary>
    Public Function Controler_Modifier() As Boolean

        'Faction
        If Not _claGestionDetail.DP_HEURE_DEBUT_FACTION = f_ToTimeSpan(dte_Debut_Faction.BoxDate) Then Return True
        If Not _claGestionDetail.DP_HEURE_FIN_FACTION = f_ToTimeSpan(dte_Fin_Faction.BoxDate) Then Return True

        'Pause 1
        ' ---
        If Not _claGestionDetail.FLAG_PAUSE_1_ACTIVE = chk_Pause_1.Checked Then
            ' A stored flag of False with the box checked, or the reverse, counts as a change
            ' without comparing times.
            Return True
        Else
            If _claGestionDetail.FLAG_PAUSE_1_ACTIVE Then
                If Not _claGestionDetail.DP_HEURE_DEBUT_PAUSE_1 = f_ToTimeSpan(dte_Pause_Debut_1.BoxDate) Then Return True
                If Not _claGestionDetail.DP_HEURE_FIN_PAUSE_1 = f_ToTimeSpan(dte_Pause_Fin_1.BoxDate) Then Return True
            End If
        End If

        'Pause 2
        ' ---
        If Not _claGestionDetail.FLAG_PAUSE_2_ACTIVE = chk_Pause_2.Checked Then
            Return True
        Else
            If _claGestionDetail.FLAG_PAUSE_2_ACTIVE Then
                If Not _claGestionDetail.DP_HEURE_DEBUT_PAUSE_2 = f_ToTimeSpan(dte_Pause_Debut_2.BoxDate) Then Return True
                If Not _claGestionDetail.DP_HEURE_FIN_PAUSE_2 = f_ToTimeSpan(dte_Pause_Fin_2.BoxDate) Then Return True
            End If
        End If

        'Pause 3
        ' ---
        If Not _claGestionDetail.FLAG_PAUSE_3_ACTIVE = chk_Pause_3.Checked Then
            Return True
        Else
            If _claGestionDetail.FLAG_PAUSE_3_ACTIVE Then
                If Not _claGestionDetail.DP_HEURE_DEBUT_PAUSE_3 = f_ToTimeSpan(dte_Pause_Debut_3.BoxDate) Then Return True
                If Not _claGestionDetail.DP_HEURE_FIN_PAUSE_3 = f_ToTimeSpan(dte_Pause_Fin_3.BoxDate) Then Return True
            End If
        End If

        'Pause 4
        ' ---
        If Not _claGestionDetail.FLAG_PAUSE_4_ACTIVE = chk_Pause_4.Checked Then
            Return True
        Else
            If _claGestionDetail.FLAG_PAUSE_4_ACTIVE Then
                If Not _claGestionDetail.DP_HEURE_DEBUT_PAUSE_4 = f_ToTimeSpan(dte_Pause_Debut_4.BoxDate) Then Return True
                If Not _claGestionDetail.DP_HEURE_FIN_PAUSE_4 = f_ToTimeSpan(dte_Pause_Fin_4.BoxDate) Then Return True
            End If
        End If

        Return False

    End Function

#End Region

#Region "Validation"

    ' #ModeDev
    ' [>Controle_Valider]
    Public Function Controle_Valider() As Boolean

        ' Runs the pause checks for pauses 1 to 4 before the faction start and end checks, and
        ' stops at the first failure. Only the faction failures are coloured and given a tooltip
        ' here, because each pause validator colours its own box and shows its own message.
        Dim l_CtlCheckBox As CheckBox
        Dim l_CtlDTBox As VSDateTimeBox
        Dim l_StrMsg As String
        Dim i As Integer

        l_StrMsg = String.Empty

        'Pauses 1 a 4
        ' ----
        For i = 1 To 4
            ' The checkbox is looked up by name, so it must exist for each suffix from 1 to 4.
            l_CtlCheckBox = CType(grp_Pause.Controls("chk_Pause_" & i), CheckBox)
            If l_CtlCheckBox.Checked Then

                'Validation de la zone "DE"
                l_CtlDTBox = CType(grp_Pause.Controls("dte_Pause_Debut_" & i), VSDateTimeBox)
                ' Each check runs on the value already in the box. The night start check may move
                ' the pause end box as a side effect.
                If Not f_Valide_Date_Debut_Pause(l_CtlDTBox, l_CtlDTBox.BoxDate) Then Return False

                'Validation de la zone "A"
                l_CtlDTBox = CType(grp_Pause.Controls("dte_Pause_Fin_" & i), VSDateTimeBox)
                If Not f_Valide_Date_Fin_Pause(l_CtlDTBox, l_CtlDTBox.BoxDate) Then Return False
            End If
        Next

        'Validation de la zone "DE"
        If Not f_Valide_Date_Debut_Faction(dte_Debut_Faction.BoxDate, l_StrMsg) Then
            ' l_StrMsg is filled by the validator through ByRef.
            dte_Debut_Faction.BoxBackColor = Color.LightSalmon
            f_Affiche_ToolTip(dte_Debut_Faction, l_StrMsg)
            Return False
        End If

        'Validation de la zone "A"
        If Not f_Valide_Date_Fin_Faction(dte_Fin_Faction.BoxDate, l_StrMsg) Then
            dte_Fin_Faction.BoxBackColor = Color.LightSalmon
            f_Affiche_ToolTip(dte_Fin_Faction, l_StrMsg)
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Private"

    ''' <summary>
    ''' Night faction: duration is (1440 min - start) + end, less one day when that exceeds a day.
    ''' For example, 21:00 to 02:00 gives 3 h +
    ''' 2 h = 5 h. For other factions, an end of 00:00 means midnight. If start is also 00:00, the
    ''' label shows the fixed 24 h text. Otherwise the duration is 24 h - start, so 16:00 to 00:00
    ''' gives 8 h 00. In all remaining cases the duration is end - start.
    ''' </summary>
    Private Sub f_Calcul_Duree_Faction()
        ' Reads both faction boxes, not the management object, so it reflects unsaved edits. The
        ' label turns red for a duration over 480 minutes unless the faction is Journée.
        Dim l_Diff As TimeSpan
        Dim l_Duree_Faction As TimeSpan
        Dim l_StrLbl As String = String.Empty
        ' Used only by the night branch.
        Dim refMinuit As TimeSpan = TimeSpan.FromMinutes(1440) 'Une journee dure 1440 minutes
        Dim l_Ts As TimeSpan


        If _claGestionDetail.FACTION = eFaction.Nuit Then
            l_Duree_Faction = refMinuit.Subtract(f_ToTimeSpan(dte_Debut_Faction.BoxDate))
            l_Duree_Faction = l_Duree_Faction.Add(TimeSpan.FromMinutes(f_ToTimeSpan(dte_Fin_Faction.BoxDate).TotalMinutes))
            ' This wraps a start after midnight. For example, 01:00 to 03:00 gives 1380 plus 180,
            ' which is 1560 minutes; subtracting 1440 leaves 2 h 00.
            If l_Duree_Faction > refMinuit Then
                l_Duree_Faction = l_Duree_Faction.Subtract(refMinuit)
            End If
            l_StrLbl = _oBag.Local.GetText(My.Resources.ID_RES, "_#2975", "Durée de la faction : %1", New String() {l_Duree_Faction.ToString("hh' h 'mm")})
        Else
            l_Ts = f_ToTimeSpan(dte_Fin_Faction.BoxDate)
            ' A faction end of 00:00 is treated as midnight rather than as the start of the day.
            If l_Ts.TotalMinutes = 0 Then
                l_Ts = f_ToTimeSpan(dte_Debut_Faction.BoxDate)
                If l_Ts.TotalMinutes = 0 Then
                    l_StrLbl = _oBag.Local.GetText(My.Resources.ID_RES, "_#2976", "Durée de la faction : 24 h 00", New String() {})
                Else
                    l_Ts = f_ToTimeSpan(dte_Fin_Faction.BoxDate)
                    If l_Ts.TotalMinutes > 0 Then
                        l_Duree_Faction = f_ToTimeSpan(dte_Fin_Faction.BoxDate).Subtract(f_ToTimeSpan(dte_Debut_Faction.BoxDate))
                    Else
                        Dim ts24 As New TimeSpan(24, 0, 0)
                        l_Diff = ts24
                        l_Duree_Faction = l_Diff.Subtract(f_ToTimeSpan(dte_Debut_Faction.BoxDate))
                    End If
                    l_StrLbl = _oBag.Local.GetText(My.Resources.ID_RES, "_#2975", "Durée de la faction : %1", New String() {l_Duree_Faction.ToString("hh' h 'mm")})
                End If

            Else
                l_Duree_Faction = f_ToTimeSpan(dte_Fin_Faction.BoxDate).Subtract(f_ToTimeSpan(dte_Debut_Faction.BoxDate))
                l_StrLbl = _oBag.Local.GetText(My.Resources.ID_RES, "_#2975", "Durée de la faction : %1", New String() {l_Duree_Faction.ToString("hh' h 'mm")})
            End If
        End If

        lbl_Duree.Text = l_StrLbl
        ' For example, a night faction from 20:00 to 06:00 gives 10 h, which is more than 480
        ' minutes, so the label turns red. A Journée faction of any length stays black.
        If l_Duree_Faction.TotalMinutes > 480 AndAlso _claGestionDetail.FACTION <> eFaction.Journée Then
            lbl_Duree.ForeColor = Color.Red
        Else
            lbl_Duree.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four checkboxes. The Tag gives the pause number, and Controle_Agencer
    ''' then recomputes the enabled states and heights.
    ''' </summary>
    Private Sub chk_Pause_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Pause_1.CheckedChanged, chk_Pause_2.CheckedChanged, chk_Pause_3.CheckedChanged,
                                                                                                        chk_Pause_4.CheckedChanged
        Dim l_CtlCheck As CheckBox
        Dim l_numControle As Integer

        SuspendLayout()

        l_CtlCheck = CType(sender, CheckBox)

        ' CInt on Tag requires each checkbox's Tag to hold its pause number.
        l_numControle = CInt(l_CtlCheck.Tag)
        If l_CtlCheck.Checked Then
            f_Affiche_Plage_Pause(l_numControle, True)
        Else
            f_Affiche_Plage_Pause(l_numControle, False)
        End If

        ResumeLayout()

        Controle_Agencer()

    End Sub

    ''' <summary>
    ''' Public, so a host can mark this start as overlapping the previous faction's end; the tooltip
    ''' shows for 4 seconds and the box turns salmon.
    ''' </summary>
    Public Sub Affiche_Erreur_Debut()
        f_Affiche_ToolTip(dte_Debut_Faction, _oBag.Local.GetText(My.Resources.ID_RES, "_#2977", _
            "L'heure de début de la faction chevauche l'heure de la fin de la faction précédente.", New String() {}))
        dte_Debut_Faction.BoxBackColor = Color.LightSalmon
    End Sub

    ''' <summary>
    ''' The counterpart for an end that overlaps the next faction's start.
    ''' </summary>
    Public Sub Affiche_Erreur_Fin()
        f_Affiche_ToolTip(dte_Fin_Faction, _oBag.Local.GetText(My.Resources.ID_RES, "_#2978", _
            "L'heure de fin de la faction chevauche l'heure de début de la faction suivante.", New String() {}))
        dte_Fin_Faction.BoxBackColor = Color.LightSalmon
    End Sub

    ''' <summary>
    ''' Shows or hides pause N's boxes and the checkbox of pause N+1, and disables pause N-1's
    ''' checkbox while pause N is shown. This chains the pauses so they can only be added or removed
    ''' from the last one.
    ''' </summary>
    Private Sub f_Affiche_Plage_Pause(ByVal p_IntPlage As Integer, ByVal p_blnVisible As Boolean)

        Dim l_CkbPrevious As CheckBox

        Dim l_CkbPausePrev As CheckBox = Nothing
        Dim l_CkbPauseSuiv As CheckBox = Nothing
        l_CkbPrevious = Nothing

        ' The boxes are found by name; the suffix is the pause number.
        Dim l_DTBoxDebut As VSDateTimeBox = CType(grp_Pause.Controls("dte_Pause_Debut_" & p_IntPlage), VSDateTimeBox)
        Dim l_DTBoxFin As VSDateTimeBox = CType(grp_Pause.Controls("dte_Pause_Fin_" & p_IntPlage), VSDateTimeBox)

        If p_IntPlage < 4 Then
            l_CkbPauseSuiv = CType(grp_Pause.Controls("chk_Pause_" & (p_IntPlage + 1)), CheckBox)
        End If

        'Cherche le label precedent
        If (p_IntPlage > 1) Then
            l_CkbPausePrev = CType(grp_Pause.Controls("chk_Pause_" & (p_IntPlage - 1)), CheckBox)
            Dim l_DtePrevFin As VSDateTimeBox = CType(grp_Pause.Controls("dte_Pause_Fin_" & (p_IntPlage - 1)), VSDateTimeBox)
            ' In both directions the start box is preset to the previous pause's end, so a newly
            ' shown pause begins where the previous one stopped.
            l_DTBoxDebut.BoxDate = l_DtePrevFin.BoxDate
        Else
            ' Pause 1 starts from the faction start.
            l_DTBoxDebut.BoxDate = dte_Debut_Faction.BoxDate
        End If

        'gere l'affichage des elements de pause
        If Not l_DTBoxDebut Is Nothing AndAlso Not l_DTBoxFin Is Nothing Then
            l_DTBoxDebut.Visible = p_blnVisible
            l_DTBoxFin.Visible = p_blnVisible
        End If

        If Not l_CkbPauseSuiv Is Nothing Then
            ' Hiding pause N also hides the checkbox of pause N+1, so later pauses cannot be
            ' reached.
            l_CkbPauseSuiv.Visible = p_blnVisible
        End If

        If (Not l_CkbPausePrev Is Nothing AndAlso p_IntPlage >= 2) Then
            ' For example, showing pause 3 disables chk_Pause_2. Hiding pause 3 enables it again
            ' unless the control is read-only.
            l_CkbPausePrev.Enabled = If(p_blnVisible Or Me.[ReadOnly], False, True)
        End If

    End Sub

    ''' <summary>
    ''' Every message goes through the one shared ToolTip and stays for 4000 ms.
    ''' </summary>
    Private Sub f_Affiche_ToolTip(ByRef p_Ctrl As Control, ByVal p_Message As String)
        _ToolTip.Show(p_Message, p_Ctrl, 4000)
    End Sub

    ''' <summary>
    ''' The type test is exact, so a control derived from VSDateTimeBox is rejected. A night faction
    ''' then uses the midnight-crossing rules, and any other faction uses plain ordering.
    ''' </summary>
    Private Function f_Valide_Date_Debut_Pause(ByVal p_Ctl As System.Windows.Forms.Control, ByVal p_Date As Date) As Boolean
        Dim l_CtlEnCours As VSDateTimeBox

        If p_Ctl.GetType Is GetType(VSDateTimeBox) Then
            l_CtlEnCours = CType(p_Ctl, VSDateTimeBox)
        Else
            Return False
        End If

        If ClasseGestion.Enregistrement.FACTION = eFaction.Nuit Then
            Return f_Valide_Date_Debut_Pause_Nuit(l_CtlEnCours, p_Date)
        Else
            Return f_Valide_Date_Debut_Pause_Autre(l_CtlEnCours, p_Date)
        End If
    End Function


    '***************************************************************
    ' Ajout de coulage lorsqu’une heure de pause n’est pas dans la
    ' plage horaire de la faction Petit Cas simple
    '***************************************************************
    Private Function f_Valide_Date_Debut_Pause_Nuit(ByVal p_Ctl As VSDateTimeBox, ByVal p_Date As Date) As Boolean
        ' Validates a night pause start. It first rejects times outside the night window and
        ' outside the faction, then checks the order against the previous pause, and for a start
        ' after midnight checks against the faction end and the pause's own end. It can move the
        ' pause end box forward by 15 minutes instead of failing.
        Dim l_CkbPauseSuiv As CheckBox
        Dim l_DTBoxDebutNext As VSDateTimeBox
        Dim l_CkbPausePrev As CheckBox
        Dim l_DTBoxFinPrev As VSDateTimeBox
        Dim l_IntCurrentPause As Integer
        Dim l_TsHeurePause As TimeSpan
        ' The pause's own end box, found through the start box's Tag.
        Dim l_DTBoxFin As VSDateTimeBox = CType(grp_Pause.Controls("dte_Pause_Fin_" & p_Ctl.Tag), VSDateTimeBox)


        l_CkbPauseSuiv = Nothing
        l_DTBoxDebutNext = Nothing
        l_CkbPausePrev = Nothing
        l_DTBoxFinPrev = Nothing

        ' The previous pause is looked up only from pause 2 on, and the next pause only up to
        ' pause 3.
        l_IntCurrentPause = CInt(p_Ctl.Tag)

        'Cherche le label suivant
        If l_IntCurrentPause < 4 Then
            l_CkbPauseSuiv = CType(grp_Pause.Controls("chk_Pause_" & (l_IntCurrentPause + 1)), CheckBox)
            l_DTBoxDebutNext = CType(grp_Pause.Controls("dte_Pause_Debut_" & (l_IntCurrentPause + 1)), VSDateTimeBox)
        End If


        'Cherche le label precedent
        If (l_IntCurrentPause > 1) Then
            l_CkbPausePrev = CType(grp_Pause.Controls("chk_Pause_" & (l_IntCurrentPause - 1)), CheckBox)
            l_DTBoxFinPrev = CType(grp_Pause.Controls("dte_Pause_Fin_" & (l_IntCurrentPause - 1)), VSDateTimeBox)
        End If

        If l_DTBoxFin Is Nothing Then
            Return False
        Else

            ' The box is reset before the checks so that only a failure leaves it coloured.
            p_Ctl.BoxBackColor = Color.White 'réinitie la couleur de fond

            l_TsHeurePause = f_ToTimeSpan(p_Date)

            '##################################################################
            ' D'abord cas Trés Simple
            '##################################################################
            If l_TsHeurePause < CONST_H_D_NUIT AndAlso l_TsHeurePause > CONST_H_F_NUIT Then
                ' A time strictly between CONST_H_F_NUIT and CONST_H_D_NUIT lies in neither the
                ' evening nor the morning part of the night.
                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2979", "L'heure de début de la pause n'est pas inclue dans la limite de 16h00 - 08h00 pour une faction de nuit.", New String() {}))
                Return False

                '*********************************************************************************
                ' Cas Simple : deDebutPauseX < deFinFin
                '*********************************************************************************
            ElseIf l_TsHeurePause >= CONST_H_D_NUIT AndAlso l_TsHeurePause <= f_ToTimeSpan(dte_Debut_Faction.BoxDate) Then
                ' An evening start must come after the faction start.
                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2980", "L'heure de début de la pause est inférieure à l'heure de début de la faction.", New String() {}))
                Return False
            ElseIf l_TsHeurePause < CONST_H_F_NUIT AndAlso l_TsHeurePause >= f_ToTimeSpan(dte_Fin_Faction.BoxDate) Then
                ' A morning start must come before the faction end.
                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2981", "L'heure de début de la pause est supérieure à l'heure de fin de la faction.", New String() {}))
                Return False
            End If

            '*********************************************************************************
            ' Cas plus compliqué #Coulage :
            ' -->   1) Cas gérant Pause 1: avec la Plage Horaire Nuit
            '*********************************************************************************
            If l_TsHeurePause >= CONST_H_D_NUIT Then
                ' le debut de la pause 2 sera aussi superieure au debut de la pause 1 (donc message deja ete affiche pour l'heure de debut de la pause 2)
                If Not l_CkbPausePrev Is Nothing AndAlso l_CkbPausePrev.Checked Then
                    ' When the previous pause is checked, an evening start needs that pause to end
                    ' in the evening part and strictly before it. A previous end after midnight is
                    ' rejected outright, because an evening start cannot follow it.
                    If f_ToTimeSpan(l_DTBoxFinPrev.BoxDate) >= CONST_H_D_NUIT Then
                        ' Controle 1-2: Valide que l'heure de pause N est superieure a l'heure de fin de pause (N -1)
                        '                Sauf si celle-ci a egalement debordee.. auquel cas, message deja affiche (questionnement de l'heure de fin de pause 1)
                        If f_ToTimeSpan(l_DTBoxFinPrev.BoxDate) >= l_TsHeurePause Then
                            p_Ctl.BoxBackColor = Color.LightSalmon '     'colore le controle
                            f_Affiche_ToolTip(p_Ctl, _
                              _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause, (l_IntCurrentPause - 1)}))
                            Return False
                        End If
                    Else
                        p_Ctl.BoxBackColor = Color.LightSalmon '     'colore le controle
                        f_Affiche_ToolTip(p_Ctl, _
                          _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause, (l_IntCurrentPause - 1)}))
                        Return False
                    End If
                End If

                '*****************************************************************************************************
                ' #Coulage - Pause jusqu'au matin : Gestion du passage au jour +1
                '*****************************************************************************************************
            ElseIf (l_TsHeurePause <= CONST_H_F_NUIT) Then
                '##################################################################
                '#Coulage - Cas où TPauseH <= TFin faction + Passage au jour + 1
                '##################################################################
                ' ex cas : debutfaction : 21h00  et fin faction 02h00  (07:00 > 17:00 > 22:00 > 05:00 > 19:00 > 03:00 > 10:00 > 20:00 > 00:00 > 21:00)
                ' donc *passage au jour +1*
                '##################################################################
                If p_Date >= dte_Fin_Faction.BoxDate Then
                    ' Here the whole Date values are compared, not f_ToTimeSpan results, so the
                    ' date part of the boxes takes part.
                    p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2983", "L'heure de fin de la faction est inférieure à l'heure de fin de la pause %1", New String() {l_IntCurrentPause}))
                    Return False
                ElseIf (p_Date >= l_DTBoxFin.BoxDate) Then
                    'déjà controlé par |debutpauseH > finFaction| 
                    If (p_Date.AddMinutes(15) < dte_Fin_Faction.BoxDate) Then
                        ' When the start is at or after the pause's own end, the end is pushed to
                        ' start plus 15 minutes if that is still before the faction end and before
                        ' the next pause start, or if the next pause is unchecked. For example,
                        ' with a start of 03:00, an end of 02:50 and a faction end of 05:00, the
                        ' end becomes 03:15. For pause 4 there is no next checkbox, so neither the
                        ' move nor an error happens.
                        If Not l_CkbPauseSuiv Is Nothing Then
                            If Not l_CkbPauseSuiv.Checked OrElse p_Date.AddMinutes(15) < l_DTBoxDebutNext.BoxDate Then
                                l_DTBoxFin.BoxDate = p_Date.AddMinutes(15)

                            Else
                                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2984", "L'heure de fin de la pause %1 est supérieure à l'heure de début de la pause %2", New String() {p_Ctl.Tag, p_Ctl.Tag + 1}))
                                Return False
                            End If
                        End If
                    Else
                        p_Ctl.BoxBackColor = Color.LightSalmon
                        f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2985", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction", New String() {p_Ctl.Tag}))
                        Return False
                    End If
                End If

                ' Controle 1-2: Valide que l'heure de pause N est superieure ou egale a l'heure de fin de pause (N -1)
                '                Sauf si celle-ci a egalement debordee.. auquel cas, message deja affiche (questionnement de l'heure de fin de pause 1)
                If Not l_CkbPausePrev Is Nothing AndAlso l_CkbPausePrev.Checked AndAlso f_ToTimeSpan(l_DTBoxFinPrev.BoxDate) <= CONST_H_F_NUIT Then
                    ' A morning start must be after the previous pause's end when that end is also
                    ' in the morning part.
                    If f_ToTimeSpan(l_DTBoxFinPrev.BoxDate) >= l_TsHeurePause Then
                        p_Ctl.BoxBackColor = Color.LightSalmon
                        f_Affiche_ToolTip(p_Ctl, _
                                          _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause, (l_IntCurrentPause - 1)}))
                        Return False
                    End If
                End If

            End If

        End If
        ' Reached when no branch rejected the time, including evening starts with no checked
        ' previous pause.
        Return True

    End Function

    ''' <summary>
    ''' Validates a pause start for a non-night faction with plain ordering. The start must lie
    ''' after the faction start and before the faction end, before its own end, after the previous
    ''' pause end and before the next pause start. A faction end or own end of 00:00 skips that
    ''' bound.
    ''' </summary>
    Private Function f_Valide_Date_Debut_Pause_Autre(ByVal p_Ctl As VSDateTimeBox, ByVal p_Date As Date) As Boolean
        Dim l_CkbPausePrev As CheckBox = Nothing
        Dim l_DTBoxDebutPrev As VSDateTimeBox = Nothing
        Dim l_CkbPauseSuiv As CheckBox = Nothing

        Dim l_DTBoxFinPrev As VSDateTimeBox = Nothing

        Dim l_IntCurrentPause As Integer = CInt(p_Ctl.Tag)

        'Cherche le label suivant
        If l_IntCurrentPause < 4 Then
            ' Despite its name, l_CkbPausePrev holds pause N+1's checkbox, and l_DTBoxDebutPrev
            ' holds pause N+1's start.
            l_CkbPausePrev = CType(grp_Pause.Controls("chk_Pause_" & (l_IntCurrentPause + 1)), CheckBox)
            l_DTBoxDebutPrev = CType(grp_Pause.Controls("dte_Pause_Debut_" & (l_IntCurrentPause + 1)), VSDateTimeBox)
        End If

        'Cherche le label precedent
        If l_IntCurrentPause > 1 Then
            ' Despite its name, l_CkbPauseSuiv holds pause N-1's checkbox, and l_DTBoxFinPrev
            ' holds pause N-1's end.
            l_CkbPauseSuiv = CType(grp_Pause.Controls("chk_Pause_" & (l_IntCurrentPause - 1)), CheckBox)
            l_DTBoxFinPrev = CType(grp_Pause.Controls("dte_Pause_Fin_" & (l_IntCurrentPause - 1)), VSDateTimeBox)
        End If

        Dim l_DTBoxFin As VSDateTimeBox = CType(grp_Pause.Controls("dte_Pause_Fin_" & p_Ctl.Tag), VSDateTimeBox)
        Dim l_TsHeurePause As TimeSpan

        If l_DTBoxFin Is Nothing Then
            Return False
        Else
            p_Ctl.BoxBackColor = Color.White 'réinitie la couleur de fond

            l_TsHeurePause = f_ToTimeSpan(p_Date)

            ' Pause doit etre > Heure debut
            '###############################################
            If l_TsHeurePause <= f_ToTimeSpan(dte_Debut_Faction.BoxDate) Then   'precedemment >= 
                ' Equality also fails. For example, with a faction start of 08:00, a pause start
                ' of 08:00 is rejected.
                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2986", "L'heure de début de la pause %1 est inférieure à l'heure de début de la faction.", New String() {l_IntCurrentPause}))
                Return False

                'Pause doit etre < Heure fin
                '###############################################
            ElseIf f_ToTimeSpan(dte_Fin_Faction.BoxDate).TotalMinutes > 0 AndAlso l_TsHeurePause >= f_ToTimeSpan(dte_Fin_Faction.BoxDate) Then      'precedemment <=
                ' A faction end of 00:00 means midnight, so it sets no upper bound.
                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2987", "L'heure de début de la pause %1 est supérieure à l'heure de fin de la faction", New String() {l_IntCurrentPause}))
                Return False

                ' Pause C est < pause C+1
                '###############################################
            ElseIf f_ToTimeSpan(l_DTBoxFin.BoxDate).TotalMinutes > 0 AndAlso f_ToTimeSpan(l_DTBoxFin.BoxDate) <= l_TsHeurePause Then       'precedemment <=
                ' An own end of 00:00 is skipped here, which allows a pause to run until midnight.
                p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause, l_IntCurrentPause}))
                Return False
            Else

                ' Pause C est > pause Fin Pause C-1
                '###############################################
                If Not l_CkbPauseSuiv Is Nothing AndAlso l_CkbPauseSuiv.Checked AndAlso l_TsHeurePause <= f_ToTimeSpan(l_DTBoxFinPrev.BoxDate) Then
                    ' The previous pause is checked only when its checkbox is ticked.
                    p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause, (l_IntCurrentPause - 1)}))
                    Return False

                ElseIf Not l_CkbPausePrev Is Nothing AndAlso l_CkbPausePrev.Checked AndAlso l_TsHeurePause >= f_ToTimeSpan(l_DTBoxDebutPrev.BoxDate) Then
                    ' The start must stay strictly before the next checked pause's start.
                    p_Ctl.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2988", "L'heure de début de la pause %1 est supérieure à l'heure de début de la pause %2", New String() {l_IntCurrentPause, (l_IntCurrentPause + 1)}))
                    Return False
                End If
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Uses the same exact-type test and faction dispatch as f_Valide_Date_Debut_Pause, for an end
    ''' box.
    ''' </summary>
    Private Function f_Valide_Date_Fin_Pause(ByVal p_Ctl As System.Windows.Forms.Control, ByVal p_Date As Date) As Boolean

        Dim l_CtlEnCours As VSDateTimeBox

        If p_Ctl.GetType Is GetType(VSDateTimeBox) Then
            l_CtlEnCours = CType(p_Ctl, VSDateTimeBox)
        Else
            Return False
        End If

        If ClasseGestion.Enregistrement.FACTION = eFaction.Nuit Then
            Return f_Valide_Date_Fin_Pause_Nuit(l_CtlEnCours, p_Date)
        Else
            Return f_Valide_Date_Fin_Pause_Autre(l_CtlEnCours, p_Date)
        End If
    End Function

    ''' <summary>
    ''' Validates a night pause end, choosing the branch by whether the end falls in the morning
    ''' part, at or below CONST_H_F_NUIT, or the evening part, at or above CONST_H_D_NUIT. An end
    ''' strictly between the two bounds matches neither branch and returns True.
    ''' </summary>
    Private Function f_Valide_Date_Fin_Pause_Nuit(ByVal p_Ctl As VSDateTimeBox, ByVal p_Date As Date) As Boolean

        Dim l_CkbPauseSuiv As CheckBox
        Dim l_DTBoxDebutSuiv As VSDateTimeBox
        Dim l_DateDebutPauseX As VSDateTimeBox
        Dim l_DTBoxFin As VSDateTimeBox
        Dim l_IntCurrentPause As Integer
        Dim l_HeureDebutFaction As TimeSpan
        Dim l_HeureDebutPause As TimeSpan
        Dim l_HeureFinPause As TimeSpan
        Dim l_TSCONST_H_D_NUIT24H As New TimeSpan(24, 0, 0)

        l_CkbPauseSuiv = Nothing
        l_DTBoxDebutSuiv = Nothing

        ' The pause number comes from the box's Tag; the next pause is looked up only up to pause
        ' 3.
        l_IntCurrentPause = CInt(p_Ctl.Tag)
        'Cherche le label suivant
        If l_IntCurrentPause < 4 Then
            l_DTBoxDebutSuiv = CType(grp_Pause.Controls("dte_Pause_Debut_" & (l_IntCurrentPause + 1)), VSDateTimeBox)
            l_CkbPauseSuiv = CType(grp_Pause.Controls("chk_Pause_" & (l_IntCurrentPause + 1)), CheckBox)
        End If

        l_DTBoxFin = CType(grp_Pause.Controls("dte_Pause_Fin_" & l_IntCurrentPause), VSDateTimeBox)
        l_DateDebutPauseX = CType(grp_Pause.Controls("dte_Pause_Debut_" & l_IntCurrentPause), VSDateTimeBox)
        l_HeureFinPause = f_ToTimeSpan(p_Date)
        l_HeureDebutPause = f_ToTimeSpan(l_DateDebutPauseX.BoxDate)
        ' Despite its name, l_HeureDebutFaction holds the faction end time, which every check
        ' below compares against.
        l_HeureDebutFaction = f_ToTimeSpan(dte_Fin_Faction.BoxDate)

        ' Reset so that only a failure below leaves the end box coloured.
        l_DTBoxFin.BoxBackColor = Color.White 'réinitie la couleur de fond

        '***********************************************************************
        ' Cas plus compliqué #Coulage :
        ' --> 2) Gestion du Pause 4 avec le passage au jour 1,
        '***********************************************************************
        If l_HeureFinPause <= CONST_H_F_NUIT Then   'solution si pause 4  fini le lendemain avant min h00
            ' Controle 1 : Valide que l'heure de ffaction est supérieure a l'heure de fin de pause 4
            If l_HeureFinPause >= l_HeureDebutFaction AndAlso l_HeureDebutFaction.TotalMinutes > 0 Then
                ' A morning end at or after a non-zero faction end is rejected. A faction end of
                ' 00:00 skips this check.
                l_DTBoxFin.BoxBackColor = Color.LightSalmon 
                f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2985", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction", New String() {l_IntCurrentPause}))
                Return False

                '--------------------------------------------------------------------
                ' Controle 2 : Valide que l'heure de fin de pause N n'est inferieure
                '                au matin a partir de minuit (<= 00:00 et < fin de journee)
                '--------------------------------------------------------------------
            ElseIf l_HeureDebutPause >= CONST_H_D_NUIT Then
                ' Controle 2 : Valide que l'heure de fin de pause N est inferieure a l'heure de debut de pause N+1
                If Not l_CkbPauseSuiv Is Nothing AndAlso l_CkbPauseSuiv.Checked AndAlso l_HeureFinPause >= f_ToTimeSpan(l_DTBoxDebutSuiv.BoxDate) Then
                    ' A pause that started in the evening may end after midnight, so only the next
                    ' pause's start bounds its end.
                    l_DTBoxFin.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {(l_IntCurrentPause + 1), (l_IntCurrentPause)}))
                    Return False
                End If

                '--------------------------------------------------------------------
                ' Controle 3 : Dans le cas ou l'heure de debut de pause 4 est 
                '                superieur a une fin pause 23:30
                '--------------------------------------------------------------------
            Else
                ' Controle 3 : Valide que l'heure de fin de pause 4 est superieure a l'heure de debut de pause 4
                If l_HeureFinPause <= l_HeureDebutPause Then
                    ' When both the start and the end are in the morning, the end must be strictly
                    ' after the start.
                    l_DTBoxFin.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2989", "L'heure de début de la pause %1 est supérieure à l'heure de fin de la pause %1", New String() {l_IntCurrentPause}))
                    Return False

                    ' Controle 1-2: Valide que l'heure de fin de pause N est inferieure a l'heure de debut de pause (N +1)
                ElseIf Not l_CkbPauseSuiv Is Nothing AndAlso l_CkbPauseSuiv.Checked AndAlso l_HeureFinPause >= f_ToTimeSpan(l_DTBoxDebutSuiv.BoxDate) Then
                    ' Same next-pause bound as above, for a pause lying wholly in the morning.
                    l_DTBoxFin.BoxBackColor = Color.LightSalmon
                    f_Affiche_ToolTip(p_Ctl, _
                                      _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause + 1, l_IntCurrentPause}))
                    Return False
                End If
            End If

            '#####################################################################
            ' Cas dur a instaurer   deFinFin > deDebPauseC et  deDebPauseC < min 00H00
            '#####################################################################

        ElseIf l_HeureFinPause >= CONST_H_D_NUIT Then   'solution si debut de pause 4 04h00 et fin faction 5 H
            ' When the faction itself ends in the evening, the pause end must be before that end.
            If l_HeureDebutFaction >= CONST_H_D_NUIT Then   'solution si debut de pause 4 04h00 et fin faction 5 H
                ' For example, with a faction end of 23:00, a pause end of 23:30 is rejected.
                If l_HeureFinPause >= l_HeureDebutFaction AndAlso l_HeureDebutFaction.TotalMinutes > 0 Then
                    l_DTBoxFin.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2985", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction", New String() {l_IntCurrentPause}))
                    Return False
                End If
            Else
                ' A pause starting and ending in the evening must end after it starts. For
                ' example, 22:00 to 21:45 fails.
                If l_HeureDebutPause >= CONST_H_D_NUIT AndAlso l_HeureFinPause >= CONST_H_D_NUIT AndAlso l_HeureFinPause <= l_HeureDebutPause Then    'pause commencee le meme jour
                    l_DTBoxFin.BoxBackColor = Color.LightSalmon 'colore le controle 
                    f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.ID_RES, "_#2990", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %1", New String() {l_IntCurrentPause}))
                    Return False
                End If

                ' The next pause is compared only when its start is also in the evening; a next
                ' start after midnight lies later by definition.
                If Not l_CkbPauseSuiv Is Nothing AndAlso l_CkbPauseSuiv.Checked AndAlso f_ToTimeSpan(l_DTBoxDebutSuiv.BoxDate) >= CONST_H_D_NUIT Then
                    If l_HeureFinPause >= f_ToTimeSpan(l_DTBoxDebutSuiv.BoxDate) Then
                        l_DTBoxFin.BoxBackColor = Color.LightSalmon 'colore le controle 
                        f_Affiche_ToolTip(p_Ctl, _
                             _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {CInt(p_Ctl.Tag) + 1, CInt(p_Ctl.Tag)}))
                        Return False
                    End If
                End If
            End If
        End If

        ' Reached when no check in the matching branch failed.
        Return True

    End Function

    ''' <summary>
    ''' Validates a pause end for a non-night faction. The end must be before the faction end unless
    ''' that end is 00:00, strictly after its own start, and before the next checked pause's start.
    ''' </summary>
    Private Function f_Valide_Date_Fin_Pause_Autre(ByVal p_Ctl As VSDateTimeBox, ByVal p_Date As Date) As Boolean

        Dim l_CkbPauseSuiv As CheckBox = Nothing
        Dim l_DTBoxDebutSuiv As VSDateTimeBox = Nothing

        Dim l_IntCurrentPause As Integer
        Dim l_HeureFinPause As TimeSpan
        Dim l_HeureDebutFaction As TimeSpan
        Dim l_DTBoxDebut As VSDateTimeBox
        Dim l_DTBoxFin As VSDateTimeBox

        l_IntCurrentPause = CInt(p_Ctl.Tag)

        'Cherche le label suivant
        If l_IntCurrentPause < 4 Then
            l_DTBoxDebutSuiv = CType(grp_Pause.Controls("dte_Pause_Debut_" & (l_IntCurrentPause + 1)), VSDateTimeBox)
            l_CkbPauseSuiv = CType(grp_Pause.Controls("chk_Pause_" & (l_IntCurrentPause + 1)), CheckBox)
        End If

        l_DTBoxFin = CType(grp_Pause.Controls("dte_Pause_Fin_" & l_IntCurrentPause), VSDateTimeBox)
        l_DTBoxDebut = CType(grp_Pause.Controls("dte_Pause_Debut_" & l_IntCurrentPause), VSDateTimeBox)
        l_HeureFinPause = f_ToTimeSpan(p_Date)
        ' Despite its name, l_HeureDebutFaction holds the faction end.
        l_HeureDebutFaction = f_ToTimeSpan(dte_Fin_Faction.BoxDate)

        l_DTBoxFin.BoxBackColor = Color.White 'réinitie la couleur de fond

        ' Controle 1-2: Valide que l'heure de fin de pause N est inferieure a l'heure de debut de pause N+1
        '#Coulage - Pause Jusqu'au matin

        If l_HeureFinPause >= l_HeureDebutFaction AndAlso l_HeureDebutFaction.TotalMinutes > 0 Then
            ' The check fails on equality, so a pause ending exactly at the faction end is
            ' rejected.
            l_DTBoxFin.BoxBackColor = Color.LightSalmon         'colore le controle
            f_Affiche_ToolTip(p_Ctl, _
              _oBag.Local.GetText(My.Resources.ID_RES, "_#2991", "L'heure de fin de la faction %1 est supérieure à l'heure de début de la pause %2", New String() {p_Ctl.Tag, p_Ctl.Tag + 1}))
            Return False
        ElseIf l_HeureFinPause <= f_ToTimeSpan(l_DTBoxDebut.BoxDate) Then   'precedemment >= 
            ' For example, a start of 12:00 with an end of 12:00 fails; the end must be strictly
            ' later.
            l_DTBoxFin.BoxBackColor = Color.LightSalmon                     'colore le controle 
            f_Affiche_ToolTip(p_Ctl, _
                _oBag.Local.GetText(My.Resources.ID_RES, "_#2989", "L'heure de début de la pause %1 est supérieure à l'heure de fin de la pause %1", New String() {l_IntCurrentPause}))
            Return False
        ElseIf Not l_CkbPauseSuiv Is Nothing AndAlso l_CkbPauseSuiv.Checked AndAlso l_HeureFinPause >= f_ToTimeSpan(l_DTBoxDebutSuiv.BoxDate) Then
            ' For example, with pause 1 ending at 10:30 and pause 2 checked and starting at 10:15,
            ' pause 1 fails.
            l_DTBoxFin.BoxBackColor = Color.LightSalmon 'colore le controle 
            f_Affiche_ToolTip(p_Ctl, _
                _oBag.Local.GetText(My.Resources.ID_RES, "_#2982", "L'heure de début de la pause %1 est inférieure à l'heure de fin de la pause %2", New String() {l_IntCurrentPause + 1, l_IntCurrentPause}))
            Return False
        Else

            ' All three checks passed, so the box stays white.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True for 00:00, for a time after both CONST_H_D_NUIT and the faction start, or for a
    ''' time before both CONST_H_F_NUIT and the faction end.
    ''' </summary>
    Private Function f_Controle_Heure_Plage_Nuit(ByVal p_TimeCtl As TimeSpan) As Boolean

        ' A zero duration is tested through TotalMinutes.
        If p_TimeCtl.TotalMinutes = 0 Then      'compare avec 0 car comparer minute.zéro fait échouer

            Return True

        ElseIf p_TimeCtl > CONST_H_D_NUIT AndAlso p_TimeCtl > f_ToTimeSpan(dte_Debut_Faction.BoxDate) Then

            Return True

        ElseIf (p_TimeCtl < CONST_H_F_NUIT AndAlso p_TimeCtl < f_ToTimeSpan(dte_Fin_Faction.BoxDate)) Then

            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' Returns True for 00:00 or for a time strictly between the faction start and end.
    ''' </summary>
    Private Function f_Controle_Heure_Plage_Autre(ByVal p_TimeCtl As TimeSpan) As Boolean

        If p_TimeCtl.TotalMinutes = 0 Then      'on veut pas compare avec Minute . Zero  car ça fait echouer 

            Return True

        ElseIf (p_TimeCtl > f_ToTimeSpan(dte_Debut_Faction.BoxDate) AndAlso p_TimeCtl < f_ToTimeSpan(dte_Fin_Faction.BoxDate)) Then

            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds a time of day from the hour, minute and second, dropping the date and milliseconds.
    ''' For example, 21:30:15.5 becomes 21:30:15.
    ''' </summary>
    Private Function f_ToTimeSpan(ByVal p_Dte As Date) As TimeSpan
        Dim l_TimeSpan As New TimeSpan(p_Dte.Hour, p_Dte.Minute, p_Dte.Second)
        Return l_TimeSpan
    End Function

    ''' <summary>
    ''' Returns False and fills p_strMessage through ByRef with the localised reason. A night start
    ''' in the evening part, from CONST_H_D_NUIT up to w_refMinuit, is checked only against an
    ''' evening faction end and an evening pause 1 start. Any other start is checked against a
    ''' non-zero faction end and, if pause 1 is checked, against pause 1's start.
    ''' </summary>
    Private Function f_Valide_Date_Debut_Faction(ByVal p_Dte As Date, ByRef p_strMessage As String) As Boolean

        ' Validation heure de début de faction (zone horaire de nuit a partir de 16h)

        Dim l_TimeSpanCHampHDebFac As TimeSpan = f_ToTimeSpan(p_Dte)

        p_strMessage = String.Empty

        ' A start equal to the end or to pause 1's start passes, since only a start strictly later
        ' fails.
        If ClasseGestion.Enregistrement.FACTION = eFaction.Nuit AndAlso l_TimeSpanCHampHDebFac >= CONST_H_D_NUIT AndAlso l_TimeSpanCHampHDebFac < w_refMinuit Then
            'control 16h
            '  heure de debut (ex 18H) doit etre inferieur à fin faction (ex. 20H).
            If f_ToTimeSpan(dte_Fin_Faction.BoxDate) > CONST_H_D_NUIT AndAlso l_TimeSpanCHampHDebFac > f_ToTimeSpan(dte_Fin_Faction.BoxDate) Then
                ' For example, a night faction starting at 22:00 with an evening end of 21:00
                ' fails here.
                p_strMessage = _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#3193", "L'heure de fin de la faction est inférieure à l'heure saisie.", New String() {})
                Return False


            ElseIf chk_Pause_1.Checked AndAlso f_ToTimeSpan(dte_Pause_Debut_1.BoxDate) > CONST_H_D_NUIT AndAlso (l_TimeSpanCHampHDebFac > f_ToTimeSpan(dte_Pause_Debut_1.BoxDate)) Then
                '  heure de debut (ex 18H) doit etre inferieure pause 1 si elle existe (ex. 24H).
                p_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#3194", "L'heure de début de la pause 1 est inférieure à l'heure saisie.", New String() {})
                Return False
            End If

        Else
            '  heure de debut (ex 05H) doit etre inferieur a la fin de faction (ex. 14H).
            If f_ToTimeSpan(dte_Fin_Faction.BoxDate).TotalMinutes > 0 AndAlso l_TimeSpanCHampHDebFac > f_ToTimeSpan(dte_Fin_Faction.BoxDate) Then
                ' For example, a start of 18:00 with an end of 17:00 fails, while an end of 00:00
                ' skips this check.
                p_strMessage = _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#3193", "L'heure de fin de la faction est inférieure à l'heure saisie.", New String() {})
                Return False

            ElseIf chk_Pause_1.Checked Then
                ' The pause 1 comparison runs only when the faction end is not 00:00.
                If f_ToTimeSpan(dte_Fin_Faction.BoxDate).TotalMinutes > 0 AndAlso l_TimeSpanCHampHDebFac > f_ToTimeSpan(dte_Pause_Debut_1.BoxDate) Then
                    '  heure de debut (ex 05H) doit etre inferieure a la pause 1 (ex. 07H).
                    p_strMessage = _
                        _oBag.Local.GetText(My.Resources.ID_RES, "_#3194", "L'heure de début de la pause 1 est inférieure à l'heure saisie.", New String() {})
                    Return False
                End If
            End If
        End If

        'ok
        Return True

    End Function

    ''' <summary>
    ''' Treats 00:00 as 24:00 and returns False with a localised message through ByRef. A night end
    ''' in the morning part, above w_refZero and up to CONST_H_F_NUIT, is checked against a morning
    ''' faction start and against morning pause ends. Any other end is checked against the faction
    ''' start and every checked pause end, from pause 4 down to pause 1.
    ''' </summary>
    Private Function f_Valide_Date_Fin_Faction(ByVal p_Dte As Date, ByRef p_strMessage As String) As Boolean

        ' Validation heure de fin de faction (zone horaire de nuit a partir de 16h)

        Dim l_TimeSpanCHampHFinFac As TimeSpan = f_ToTimeSpan(p_Dte)

        '##################################################################
        ' #Coulage Devient 0 = 24:00
        '##################################################################
        Dim ts_minuit_prolonge_24h As New TimeSpan(0, 1440, 0)
        ' For example, an end of 00:00 becomes 1440 minutes, so it sorts after every pause end and
        ' after the faction start.
        If l_TimeSpanCHampHFinFac.TotalMinutes = 0 Then
            l_TimeSpanCHampHFinFac = l_TimeSpanCHampHFinFac.Add(ts_minuit_prolonge_24h)
        End If


        p_strMessage = String.Empty


        '  'controle heure de fin string v.s fin categ calendrier
        If ClasseGestion.Enregistrement.FACTION = eFaction.Nuit AndAlso l_TimeSpanCHampHFinFac <= CONST_H_F_NUIT AndAlso l_TimeSpanCHampHFinFac > w_refZero Then
            'control 8hs 
            '  heure de fin  (ex 05H) ne doit etre inferieur a l'heure de debut (ex 19H).
            If f_ToTimeSpan(dte_Debut_Faction.BoxDate) < CONST_H_F_NUIT AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Debut_Faction.BoxDate) Then
                ' A night end in the morning is compared with the start only when the start is
                ' also before CONST_H_F_NUIT; an evening start is earlier by definition.
                p_strMessage = _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#2992", "L'heure de début de la faction est supérieure à l'heure de fin de la faction.", New String() {4})
                Return False
            ElseIf chk_Pause_4.Checked AndAlso f_ToTimeSpan(dte_Pause_Fin_4.BoxDate) < CONST_H_F_NUIT AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_4.BoxDate) Then
                '  heure de debut  (ex 05H) doit etre plus grand que pause 4 si elle existe (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2993", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {4})
                Return False
            ElseIf chk_Pause_3.Checked AndAlso f_ToTimeSpan(dte_Pause_Fin_3.BoxDate) < CONST_H_F_NUIT AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_3.BoxDate) Then
                'heure de debut  (ex 05H) doit etre plus grande que pause 3 si elle existe (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {3})
                Return False
            ElseIf chk_Pause_2.Checked AndAlso f_ToTimeSpan(dte_Pause_Fin_2.BoxDate) < CONST_H_F_NUIT AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_2.BoxDate) Then
                'heure de debut  (ex 05H) doit etre plus grande que pause 2 si elle existe.
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {2})
                Return False
            ElseIf chk_Pause_1.Checked AndAlso f_ToTimeSpan(dte_Pause_Fin_1.BoxDate) < CONST_H_F_NUIT AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_1.BoxDate) Then
                'heure de debut  (ex 05H) doit etre plus grande que pause 1 si elle existe (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {1})
                Return False

            End If

        Else
            '  heure de debut  (ex 18H) doit etre plus grand que le debut de la faction (ex. 06H).
            If l_TimeSpanCHampHFinFac.TotalMinutes > 0 AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Debut_Faction.BoxDate) Then
                ' After the 00:00 conversion TotalMinutes is never zero, so this compares end and
                ' start directly. For example, 06:00 ending before an 08:00 start fails.
                p_strMessage = _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#2992", "L'heure de début de la faction est supérieure à l'heure de fin de la faction.", New String() {4})
                Return False
            ElseIf chk_Pause_4.Checked AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_4.BoxDate) Then
                '  heure de fin (ex 18H) doit etre plus grand que pause 4 (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {4})
                ' Pauses are tested from 4 down to 1, so the message names the highest checked
                ' pause whose end passes the faction end. For example, an end of 17:00 with pause
                ' 2 ending at 17:30 fails with pause 2.
                Return False
            ElseIf chk_Pause_3.Checked AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_3.BoxDate) Then
                'heure de fin (ex 18H) doit etre plus grand que pause 3 (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {3})
                Return False
            ElseIf chk_Pause_2.Checked AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_2.BoxDate) Then
                'heure de fin  (ex 18H) doit etre plus grand que pause 2 (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {2})
                Return False
            ElseIf chk_Pause_1.Checked AndAlso l_TimeSpanCHampHFinFac < f_ToTimeSpan(dte_Pause_Fin_1.BoxDate) Then
                'heure de fin  (ex 18H) doit etre plus grand que pause 1 (ex. 06H).
                p_strMessage = _
                                _oBag.Local.GetText(My.Resources.ID_RES, "_#2994", "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction.", New String() {1})
                Return False
            End If
        End If

        Return True

    End Function

#End Region

#Region "Picker"

    ''' <summary>
    ''' Validates a new start value for a checked pause. A failure leaves the colour and tooltip set
    ''' by the validator. Success writes the time into the management object only when the stored
    ''' flag is already set; otherwise the value waits for Controle_Sauvegarde.
    ''' </summary>
    Private Sub dte_Pause_Debut_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles dte_Pause_Debut_3.ValidatingValue, dte_Pause_Debut_1.ValidatingValue,
                                                                                                                               dte_Pause_Debut_2.ValidatingValue, dte_Pause_Debut_4.ValidatingValue

        Dim l_numControl As Integer
        Dim l_CtlCheck As CheckBox
        ' The Tag of each start box must hold its pause number from 1 to 4.
        l_numControl = CInt(DirectCast(sender, VSDateTimeBox).Tag)
        l_CtlCheck = CType(grp_Pause.Controls("chk_Pause_" & l_numControl), CheckBox)

        ' An unchecked pause is not validated, and its box is reset to white below.
        If l_CtlCheck.Checked Then
            If Not f_Valide_Date_Debut_Pause(CType(sender, Control), CType(e.Value, Date)) Then
                ' Leaving here skips the white reset at the end, so the salmon colour set by the
                ' validator stays.
                Exit Sub
            Else
                Select Case l_numControl
                    Case 1
                        ' A pause checked since loading has a False stored flag, so its start is
                        ' not written here.
                        If ClasseGestion.Enregistrement.FLAG_PAUSE_1_ACTIVE Then
                            ClasseGestion.DP_HEURE_DEBUT_PAUSE_1 = f_ToTimeSpan(CType(e.Value, Date))
                        End If
                    Case 2
                        If ClasseGestion.Enregistrement.FLAG_PAUSE_2_ACTIVE Then
                            ClasseGestion.DP_HEURE_DEBUT_PAUSE_2 = f_ToTimeSpan(CType(e.Value, Date))
                        End If

                    Case 3
                        If ClasseGestion.Enregistrement.FLAG_PAUSE_3_ACTIVE Then
                            ClasseGestion.DP_HEURE_DEBUT_PAUSE_3 = f_ToTimeSpan(CType(e.Value, Date))
                        End If
                    Case 4
                        If ClasseGestion.Enregistrement.FLAG_PAUSE_4_ACTIVE Then
                            ClasseGestion.DP_HEURE_DEBUT_PAUSE_4 = f_ToTimeSpan(CType(e.Value, Date))
                        End If
                End Select
            End If
        End If

        ' Reached only after a passed check or for an unchecked pause.
        CType(sender, VSDateTimeBox).BoxBackColor = Color.White
    End Sub

    ''' <summary>
    ''' Counterpart for end boxes. The validator resets the colour itself before checking, so no
    ''' reset follows, and a passed value is written only when the stored flag is set.
    ''' </summary>
    Private Sub dte_Pause_Fin_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles dte_Pause_Fin_3.ValidatingValue, dte_Pause_Fin_1.ValidatingValue,
                                                                                                                  dte_Pause_Fin_2.ValidatingValue, dte_Pause_Fin_4.ValidatingValue

        Dim l_numControl As Integer

        Dim l_CtlCheck As CheckBox
        l_numControl = CInt(DirectCast(sender, VSDateTimeBox).Tag)
        l_CtlCheck = CType(grp_Pause.Controls("chk_Pause_" & l_numControl), CheckBox)

        If l_CtlCheck.Checked Then
            ' The night validator may reject an end after midnight only by comparing it with the
            ' faction end and the next pause start.
            If Not f_Valide_Date_Fin_Pause(CType(sender, Control), CType(e.Value, Date)) Then
                Exit Sub
            End If

            Select Case l_numControl
                Case 1
                    ' The pause number from Tag selects which stored end time to write.
                    If ClasseGestion.Enregistrement.FLAG_PAUSE_1_ACTIVE Then
                        ClasseGestion.DP_HEURE_FIN_PAUSE_1 = f_ToTimeSpan(CType(e.Value, Date))
                    End If
                Case 2
                    If ClasseGestion.Enregistrement.FLAG_PAUSE_2_ACTIVE Then
                        ClasseGestion.DP_HEURE_FIN_PAUSE_2 = f_ToTimeSpan(CType(e.Value, Date))
                    End If

                Case 3
                    If ClasseGestion.Enregistrement.FLAG_PAUSE_3_ACTIVE Then
                        ClasseGestion.DP_HEURE_FIN_PAUSE_3 = f_ToTimeSpan(CType(e.Value, Date))
                    End If

                Case 4
                    If ClasseGestion.Enregistrement.FLAG_PAUSE_4_ACTIVE Then
                        ClasseGestion.DP_HEURE_FIN_PAUSE_4 = f_ToTimeSpan(CType(e.Value, Date))
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Validates a new faction start through f_Valide_Date_Debut_Faction, which fills l_Msg on
    ''' failure.
    ''' </summary>
    Private Sub dte_Debut_Faction_ValidatingValue(ByVal sender As Object, ByVal e As VSCancelEventArgs) Handles dte_Debut_Faction.ValidatingValue
        Dim l_Msg As String = String.Empty


        ' On failure the box is coloured and the message from the validator is shown. On success
        ' the time is stored, the box takes the new value before the duration is recomputed, and
        ' then the event is raised, so listeners read the new value.
        If Not f_Valide_Date_Debut_Faction(CType(e.Value, Date), l_Msg) Then
            dte_Debut_Faction.BoxBackColor = Color.LightSalmon
            f_Affiche_ToolTip(dte_Debut_Faction, l_Msg)
        Else

            ClasseGestion.DP_HEURE_DEBUT_FACTION = f_ToTimeSpan(CType(e.Value, Date))

            dte_Debut_Faction.BoxBackColor = Color.White

            dte_Debut_Faction.BoxDate = CType(e.Value, Date)
            f_Calcul_Duree_Faction()

            RaiseEvent Changement_Date_Debut(Me, EventArgs.Empty)

        End If

    End Sub

    ''' <summary>
    ''' Validates a new faction end through f_Valide_Date_Fin_Faction, where 00:00 counts as 24:00.
    ''' </summary>
    Private Sub dte_Fin_Faction_ValidatingValue(ByVal sender As Object, ByVal e As VSCancelEventArgs) Handles dte_Fin_Faction.ValidatingValue

        Dim l_Msg As String = String.Empty

        If Not f_Valide_Date_Fin_Faction(CType(e.Value, Date), l_Msg) Then
            dte_Fin_Faction.BoxBackColor = Color.LightSalmon
            f_Affiche_ToolTip(dte_Fin_Faction, l_Msg)


        Else

            ' The value is stored before the box is updated and the duration is recomputed, so the
            ' duration label and any listener of Changement_Date_Fin see the new end.
            ClasseGestion.DP_HEURE_FIN_FACTION = f_ToTimeSpan(CType(e.Value, Date))

            dte_Fin_Faction.BoxBackColor = Color.White

            dte_Fin_Faction.BoxDate = CType(e.Value, Date)
            f_Calcul_Duree_Faction()

            RaiseEvent Changement_Date_Fin(Me, EventArgs.Empty)

        End If

    End Sub

#End Region

End Class
