#Region "Imports"

Imports System.ComponentModel
Imports CalreVo.Controls

#End Region

''' <summary>
''' Edits one day record held by ClasseGestion: the shift's start and end times and up to four
''' breaks. Each break N uses three controls inside grp_Pause, named chk_Pause_N, dte_Pause_Debut_N
''' and dte_Pause_Fin_N, each with Tag "N". Every lookup here builds those names or reads that Tag,
''' so renaming a control or changing a Tag breaks it. A box holds a time as its MinDate plus the
''' time of day.
''' </summary>
Public Class ctlDetailJourTypeScroll

#Region "Controle detail type"

    ''' <summary>Gestion Detail</summary>
    Private _claGestionDetail As claAppGestionDetailJour

#Region "Propriete ClasseGestion"

    ''' <summary>
    ''' Raised at the end of Controle_Agencer, after the heights are set, so a host can re-lay
    ''' itself out with the new Height.
    ''' </summary>
    Public Event Agencer(ByRef sender As Object, ByVal e As EventArgs)

    ''' <summary>Obtient la classe de gestion des details de la scéance</summary>
    ''' <returns>Classe</returns>
    Public ReadOnly Property ClasseGestion() As claAppGestionDetailJour
        Get
            Return _claGestionDetail
        End Get
    End Property

#End Region

#End Region

#Region "Propriétés - Date"

    ''' <summary> Heure de début d'une plage de pause </summary>
    ''' <returns>Heure de début</returns>
    Default Public Property Debut_Pause(ByVal p_IntPause As Integer) As TimeSpan
        Get
            ' An index outside 1 to 4 finds no control, so the getter returns a zero TimeSpan and
            ' the setter does nothing.
            Dim l_dteMaske As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Debut_" & p_IntPause.ToString), CalreVo.Controls.VSDateTimeBox)

            If l_dteMaske IsNot Nothing Then
                Return Me.f_ToTimeSpan(l_dteMaske.BoxDate)
            Else
                Return New TimeSpan(0)
            End If
        End Get
        Set(ByVal value As TimeSpan)
            Dim l_dteMaske As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Debut_" & p_IntPause.ToString), CalreVo.Controls.VSDateTimeBox)

            If l_dteMaske IsNot Nothing Then
                ' The date part is rebuilt from MinDate and the getter drops it again, so only the
                ' time of day survives a round trip. For example, 25 hours lands on the next day
                ' and reads back as 01:00.
                l_dteMaske.BoxDate = l_dteMaske.MinDate.AddMinutes(value.TotalMinutes)
            End If
        End Set
    End Property

    ''' <summary> Heure de fin d'une plage de pause </summary>
    ''' <returns>Heure de fin</returns>
    Public Property Fin_Pause(ByVal p_IntPause As Integer) As TimeSpan
        Get
            Dim l_dteMaske As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Fin_" & p_IntPause.ToString), CalreVo.Controls.VSDateTimeBox)

            If l_dteMaske IsNot Nothing Then
                Return Me.f_ToTimeSpan(l_dteMaske.BoxDate)
            Else
                Return New TimeSpan(0)
            End If
        End Get
        Set(ByVal value As TimeSpan)
            Dim l_dteMaske As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Fin_" & p_IntPause.ToString), CalreVo.Controls.VSDateTimeBox)

            If l_dteMaske IsNot Nothing Then
                l_dteMaske.BoxDate = l_dteMaske.MinDate.AddMinutes(value.TotalMinutes)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Propriete nbPausesVisible
    ''' Nombres de pauses affichées. 
    ''' Impose la hauteur du control.
    ''' La premiere plage est toujours visible.
    ''' </summary>
    ''' <value>Entier</value>
    Public Property nbPausesVisible() As Integer
        Get
            ' Stays 0 until set.
            Return _nbPausesVisible
        End Get
        Set(ByVal value As Integer)

            ' Only 1 to 4 is accepted, and an unchanged value is ignored, so f_Actualise_Taille
            ' runs only on a real change.
            If value > 0 AndAlso value < 5 AndAlso _nbPausesVisible <> value Then
                _nbPausesVisible = value
                f_Actualise_Taille()

            End If
        End Set
    End Property
    ''' <summary> Propriete ReadOnly </summary>
    ''' <value>[true, false]</value>
    Public Property [ReadOnly]() As Boolean
        Get
            Return _blnReadOnly
        End Get
        Set(ByVal value As Boolean)
            _blnReadOnly = value
            ' Re-applies the read-only state to every box and checkbox at once.
            Controle_Agencer()
        End Set
    End Property

    ''' <summary>Nombres de pauses affichées</summary>
    ''' <remarks>Valeur d'origine 0 - Valeur maximum 4</remarks>
    Private _nbPausesVisible As Integer

    ''' <summary> ReadOnly </summary>
    Private _blnReadOnly As Boolean


#End Region

#Region "Gestion"

    ''' <summary> Configure le controleur pour la gestion </summary>
    ''' <remarks>Pour charger les infos spécifique planning, employé,jour</remarks>
    Public Sub Controle_Configurer(ByRef p_oBag As claBag, _
                                   ByRef p_oPlanning As AppLayer.ClaAppPlanning, _
                                   ByRef p_ClasseGestion As claAppGestionDetailJour)

        'Référence Objet
        _oBag = p_oBag
        _oPlanning = p_oPlanning
        _claGestionDetail = p_ClasseGestion

        ' Order matters here. Controle_Initialiser needs _claGestionDetail. Controle_Agencer reads
        ' the checkbox visibility that Initialiser sets. Controle_Localiser needs _oBag and
        ' _oPlanning.
        Controle_Initialiser()

        Controle_Agencer()

        Controle_Localiser()

        ' Déclaration de la tooltip pour afficher les messages d'erreurs échec sur champ
        _ToolTip.RemoveAll()
        Dim l_strMessage As String = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1371", "Erreur de saisie")
        _ToolTip.SetToolTip(Me.dte_Debut_Faction, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Fin_Faction, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Debut_1, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Debut_2, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Debut_3, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Debut_4, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Fin_1, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Fin_2, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Fin_3, l_strMessage)
        _ToolTip.SetToolTip(Me.dte_Pause_Fin_4, l_strMessage)

    End Sub

    ''' <summary> Initialise les controles d'un jour type </summary>
    Public Sub Controle_Initialiser()
        Dim l_intNbPause As Integer = 0

        'Affichage spécifique
        Me.dte_Debut_Faction.BoxDate = Me.dte_Debut_Faction.MinDate.AddTicks(Me._claGestionDetail.DP_HEURE_DEBUT_FACTION.Ticks)
        Me.dte_Fin_Faction.BoxDate = Me.dte_Fin_Faction.MinDate.AddTicks(Me._claGestionDetail.DP_HEURE_FIN_FACTION.Ticks)

        ' The steps below must run in this order. f_Affiche_Plage_Pause is called with p_blnInit
        ' True, and so is the CheckedChanged handler that setting Checked raises. Both reset the
        ' start box to the previous break's end, or to the shift start for break 1. The stored
        ' times are written last so they win over that reset.
        If Me._claGestionDetail.Enregistrement.FLAG_PAUSE_1_ACTIVE Then
            Me.f_Affiche_Plage_Pause(1, True)
            Me.chk_Pause_1.Checked = True
            Me.Debut_Pause(1) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_1
            Me.Fin_Pause(1) = _claGestionDetail.DP_HEURE_FIN_PAUSE_1
            l_intNbPause += 1
        Else
            Me.f_Affiche_Plage_Pause(1, False)
        End If

        If Me._claGestionDetail.Enregistrement.FLAG_PAUSE_2_ACTIVE Then
            Me.f_Affiche_Plage_Pause(2, True)
            Me.chk_Pause_2.Checked = True
            Me.Debut_Pause(2) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_2
            Me.Fin_Pause(2) = _claGestionDetail.DP_HEURE_FIN_PAUSE_2
            l_intNbPause += 1
        Else
            Me.f_Affiche_Plage_Pause(2, False)
        End If
        If Me._claGestionDetail.Enregistrement.FLAG_PAUSE_3_ACTIVE Then
            Me.f_Affiche_Plage_Pause(3, True)
            Me.chk_Pause_3.Checked = True
            Me.Debut_Pause(3) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_3
            Me.Fin_Pause(3) = _claGestionDetail.DP_HEURE_FIN_PAUSE_3
            l_intNbPause += 1
        Else
            Me.f_Affiche_Plage_Pause(3, False)
        End If

        If Me._claGestionDetail.Enregistrement.FLAG_PAUSE_4_ACTIVE Then
            Me.f_Affiche_Plage_Pause(4, True)
            Me.chk_Pause_4.Checked = True
            Me.Debut_Pause(4) = _claGestionDetail.DP_HEURE_DEBUT_PAUSE_4
            Me.Fin_Pause(4) = _claGestionDetail.DP_HEURE_FIN_PAUSE_4
            l_intNbPause += 1
        Else
            Me.f_Affiche_Plage_Pause(4, False)
        End If
        ' gere l'affichage du scroller si nombre de plage visible > 2
        If l_intNbPause <= 2 Then
            Me.scroller.Visible = False
        Else
            Me.scroller.Visible = True
            ' With LargeChange 2, user scrolling reaches at most Maximum - 1. For example, Maximum
            ' 4 gives a top Value of 3, which shows breaks 3 and 4.
            Me.scroller.Maximum = l_intNbPause
        End If


        Me.f_Actualise_Taille()

    End Sub

    ''' <summary>Sauvegarde les paramètres actuels du controle</summary>
    Public Sub Controle_Sauvegarde()

        ' Only the time of day is stored.
        Me._claGestionDetail.DP_HEURE_DEBUT_FACTION = Me.f_ToTimeSpan(Me.dte_Debut_Faction.BoxDate)
        Me._claGestionDetail.DP_HEURE_FIN_FACTION = Me.f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate)

        ' Only checked breaks are written. For an unchecked break, the flag is cleared and the
        ' times in the record stay as they were.
        If Me.chk_Pause_1.Checked Then
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_1_ACTIVE = True
            Me._claGestionDetail.DP_HEURE_DEBUT_PAUSE_1 = Me.f_ToTimeSpan(Me.dte_Pause_Debut_1.BoxDate)
            Me._claGestionDetail.DP_HEURE_FIN_PAUSE_1 = Me.f_ToTimeSpan(Me.dte_Pause_Fin_1.BoxDate)
        Else
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_1_ACTIVE = False
        End If

        If Me.chk_Pause_2.Checked Then
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_2_ACTIVE = True
            Me._claGestionDetail.DP_HEURE_DEBUT_PAUSE_2 = Me.f_ToTimeSpan(Me.dte_Pause_Debut_2.BoxDate)
            Me._claGestionDetail.DP_HEURE_FIN_PAUSE_2 = Me.f_ToTimeSpan(Me.dte_Pause_Fin_2.BoxDate)
        Else
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_2_ACTIVE = False
        End If
        If Me.chk_Pause_3.Checked Then
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_3_ACTIVE = True
            Me._claGestionDetail.DP_HEURE_DEBUT_PAUSE_3 = Me.f_ToTimeSpan(Me.dte_Pause_Debut_3.BoxDate)
            Me._claGestionDetail.DP_HEURE_FIN_PAUSE_3 = Me.f_ToTimeSpan(Me.dte_Pause_Fin_3.BoxDate)
        Else
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_3_ACTIVE = False
        End If
        If Me.chk_Pause_4.Checked Then
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_4_ACTIVE = True
            Me._claGestionDetail.DP_HEURE_DEBUT_PAUSE_4 = Me.f_ToTimeSpan(Me.dte_Pause_Debut_4.BoxDate)
            Me._claGestionDetail.DP_HEURE_FIN_PAUSE_4 = Me.f_ToTimeSpan(Me.dte_Pause_Fin_4.BoxDate)
        Else
            Me._claGestionDetail.Enregistrement.FLAG_PAUSE_4_ACTIVE = False
        End If

    End Sub

    ''' <summary> Appelle les methodes de Traduction aplits et Affichage des libelles </summary>
    Public Sub Controle_Localiser()
        Select Case Me._claGestionDetail.Enregistrement.FACTION
            ' For FACTION 0, the label depends on a registry setting. A FACTION outside 0 to 3
            ' leaves the label unchanged.
            Case 0
                If _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Calendrier, ecleSysRegistre_Calendrier.CalendrierPlageHoraire) Then
                    Me.lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2970", "Faction de jour")
                Else
                    Me.lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2971", "Plage horaire")
                End If

            Case 1
                Me.lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2972", "Faction de nuit")
            Case 2
                Me.lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2973", "Faction du matin")
            Case 3
                Me.lbl_Nom_Faction.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2974", "Faction de l'après-midi")
        End Select

        Me.dte_Debut_Faction.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0242", "de")
        Me.dte_Fin_Faction.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0243", "à")
        Dim dateBox As CalreVo.Controls.VSDateTimeBox
        Dim dateBoxFin As CalreVo.Controls.VSDateTimeBox
        ' Controls are found by name, and a missing one is skipped.
        For i As Byte = 1 To 4
            dateBox = CType(Me.grp_Pause.Controls.Item("dte_Pause_Debut_" + CType(i, String)), CalreVo.Controls.VSDateTimeBox)
            dateBoxFin = CType(Me.grp_Pause.Controls.Item("dte_Pause_Fin_" + CType(i, String)), CalreVo.Controls.VSDateTimeBox)
            If Not dateBox Is Nothing Then
                dateBox.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0242", "de")
            End If
            If Not dateBoxFin Is Nothing Then
                dateBoxFin.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0243", "à")
            End If
        Next
    End Sub

    ''' <summary> Destruction </summary>
    Public Sub Controle_Detruire()

        ' Only the reference to the management class is dropped; _oBag and _oPlanning are kept.
        If Me._claGestionDetail IsNot Nothing Then Me._claGestionDetail = Nothing

    End Sub

    ''' <summary>Met à jour l'affichage du composant</summary>
    Public Sub Controle_Agencer()
        Me.SuspendLayout()

        Me.dte_Debut_Faction.ReadOnly = Me._blnReadOnly
        Me.dte_Fin_Faction.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Debut_1.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Debut_2.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Debut_3.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Debut_4.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Fin_1.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Fin_2.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Fin_3.ReadOnly = Me._blnReadOnly
        Me.dte_Pause_Fin_4.ReadOnly = Me._blnReadOnly
        Me.chk_Pause_1.Enabled = Not Me._blnReadOnly
        Me.chk_Pause_2.Enabled = Not Me._blnReadOnly
        Me.chk_Pause_3.Enabled = Not Me._blnReadOnly
        Me.chk_Pause_4.Enabled = Not Me._blnReadOnly

        ' Sizing follows the highest visible break checkbox, with 25 px per row; for example, up
        ' to break 3 gives a group of 105 and a control of 140. It applies only when
        ' nbPausesVisible is 4.
        If Me.chk_Pause_4.Visible Then
            If _nbPausesVisible = 4 Then
                Me.grp_Pause.Height = 130
                Me.Height = 165
            End If
        ElseIf Me.chk_Pause_3.Visible Then
            If _nbPausesVisible = 4 Then
                Me.grp_Pause.Height = 105
                Me.Height = 140
            End If
        ElseIf Me.chk_Pause_2.Visible Then
            If _nbPausesVisible = 4 Then
                Me.grp_Pause.Height = 80
                Me.Height = 115
            End If
        ElseIf Me.chk_Pause_1.Visible Then
            If _nbPausesVisible = 4 Then
                Me.grp_Pause.Height = 55
                Me.Height = 95
            End If
        End If

        RaiseEvent Agencer(Me, New EventArgs)

        Me.ResumeLayout()

    End Sub
#End Region

#Region "Déclaration des variables"

    ''' <summary>Objet applicatif contenant le contexte des données</summary>
    Private _oBag As claBag

    ''' <summary>Objet applicatif contenant les données du planning</summary>
    Private _oPlanning As AppLayer.ClaAppPlanning

    'Déclaration d'une ToolTip
    Private _ToolTip As New ToolTip

#End Region

#Region "Déclaration des constantes"

    ''' <summary>Heure de début des factions de nuit</summary>
    Private CONST_H_D_NUIT As TimeSpan

    ''' <summary>Heure de fin des factions de nuit</summary>
    Private CONST_H_F_NUIT As TimeSpan

#End Region

#Region "Déclaration des variables de travail"

    ''' <summary>Reference à minuit</summary>
    Private w_refMinuit As TimeSpan

    ''' <summary>Reference à zero</summary>
    Private w_refZero As TimeSpan

#End Region

#Region "Actions Utilisateur"

    ''' <summary>Permet d'afficher ou de masquer une plage horaire de pause</summary>
    ''' <param name="sender">Checkbox permettant d'afficher ou de masquer une plage horaire de pause</param>
    ''' <param name="e">Paramètres standard d'un controle de formulaire</param>
    ''' <remarks>La checkbox doit être liée à un controle Date Heure nommé dte_Pause_Debut_X</remarks>
    Private Sub chk_Pause_1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chk_Pause_1.CheckedChanged, chk_Pause_2.CheckedChanged, chk_Pause_3.CheckedChanged, chk_Pause_4.CheckedChanged
        ' ResumeLayout comes before Controle_Agencer, which suspends and resumes layout itself.
        Me.SuspendLayout()
        ' Filtre sur la checkbox ayant déclanché l'evenement
        Dim l_chkMasque As CheckBox = CType(sender, CheckBox)
        ' Tag holds the break number, "1" to "4", as a string.
        Dim l_intPlageH As Integer = CType(l_chkMasque.Tag, Integer)
        If l_chkMasque.Checked Then
            f_Affiche_Plage_Pause(l_intPlageH, True)
        Else
            f_Affiche_Plage_Pause(l_intPlageH, False)
        End If
        Me.ResumeLayout()
        Controle_Agencer()
    End Sub

    ''' <summary>Permet d'afficher ou de masquer une plage horaire de pause</summary>
    ''' <param name="p_IntPlage">Entier correspondant à la plage horaire à masquer ou afficher</param>
    ''' <param name="p_blnVisible">[True, False] L'element doit il etre visible</param>
    ''' <remarks>Appelée par le Controle_Initialiser, le scroller et sur l'evenement chk_Pause_1_CheckedChanged de la checkbox</remarks>
    Private Sub f_Affiche_Plage_Pause(ByVal p_IntPlage As Integer, ByVal p_blnVisible As Boolean, Optional ByVal p_blnInit As Boolean = True)
        Dim chkReference As CheckBox = Nothing
        Dim chkSuivant As CheckBox = Nothing
        Dim chkPrecedent As CheckBox = Nothing
        Dim dtePauseDebut As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Debut_" & p_IntPlage.ToString), CalreVo.Controls.VSDateTimeBox)
        Dim dtePauseFin As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Fin_" & p_IntPlage.ToString), CalreVo.Controls.VSDateTimeBox)
        chkReference = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & p_IntPlage.ToString()), CheckBox)

        ' Break 4 has no next checkbox.
        If p_IntPlage < 4 Then
            chkSuivant = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & (p_IntPlage + 1).ToString()), CheckBox)
        End If

        ' gestion spécifique des plage horaires de pause
        If p_blnInit Then
            ' With p_blnInit, a break that is shown starts where the previous break ends, and
            ' break 1 starts at the shift start. The scroller passes False so that scrolling
            ' leaves the entered times alone.
            If p_IntPlage > 1 Then
                chkPrecedent = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & (p_IntPlage - 1).ToString()), CheckBox)
                Dim dtePauseFinChk As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Fin_" & (p_IntPlage - 1).ToString), CalreVo.Controls.VSDateTimeBox)
                dtePauseDebut.BoxDate = dtePauseFinChk.BoxDate
            Else
                dtePauseDebut.BoxDate = Me.dte_Debut_Faction.BoxDate
            End If
        End If

        If dtePauseDebut IsNot Nothing AndAlso _
           dtePauseFin IsNot Nothing Then
            dtePauseDebut.Visible = p_blnVisible
            dtePauseFin.Visible = p_blnVisible
        End If
        ' Checking a break reveals the next checkbox and unchecking hides it, so breaks can only
        ' be turned on in sequence.
        If Not chkSuivant Is Nothing Then
            chkSuivant.Visible = p_blnVisible
        End If
        ' The previous checkbox is disabled while this break is shown, so a break cannot be
        ' unchecked while a later one is active. This only happens on the p_blnInit path.
        If Not chkPrecedent Is Nothing AndAlso p_IntPlage >= 2 Then
            chkPrecedent.Enabled = Not p_blnVisible
        End If
        ' The break equal to scroller.Value goes in the top row at 22. Value + 1 goes in the
        ' bottom row, 5 px above the group's lower edge. Any other break is hidden, whatever
        ' p_blnVisible asked for.
        If Me.scroller.Value = p_IntPlage Then
            dtePauseDebut.Top = 22
            dtePauseFin.Top = 22
            chkReference.Top = 22
            chkReference.Visible = True
        ElseIf Me.scroller.Value = p_IntPlage - 1 Then
            dtePauseDebut.Top = Me.grp_Pause.Height - dtePauseDebut.Height - 5
            dtePauseFin.Top = Me.grp_Pause.Height - dtePauseFin.Height - 5
            chkReference.Top = Me.grp_Pause.Height - chkReference.Height - 5
        Else
            dtePauseDebut.Visible = False
            dtePauseFin.Visible = False
            chkReference.Visible = False
        End If

    End Sub

    ''' <summary>Affichage d'un ToolTip d'erreur sur un controle</summary>
    ''' <param name="p_Ctrl">Controle sur lequel afficher la tooltip</param>
    Private Sub f_Affiche_ToolTip(ByRef p_Ctrl As Control, ByVal p_Message As String)
        ' The tip stays for 4000 ms.
        Me._ToolTip.Show(p_Message, p_Ctrl, 4000)
    End Sub

    ''' <summary> Valide la saisie de la date début de la pause </summary>
    ''' <param name="p_Ctl">Controle en cours de validation</param>
    ''' <param name="p_Date">Date en cours de validation</param>
    ''' <returns>Booléen validant ou non la saisie</returns>
    Private Function f_Valide_Date_Debut_Pause(ByVal p_Ctl As Control, ByVal p_Date As DateTime) As Boolean
        Dim l_dteBox As CalreVo.Controls.VSDateTimeBox
        ' The exact type is compared, so a class derived from VSDateTimeBox is rejected.
        If p_Ctl.GetType Is GetType(CalreVo.Controls.VSDateTimeBox) Then
            l_dteBox = DirectCast(p_Ctl, CalreVo.Controls.VSDateTimeBox)
        Else
            Return False
        End If

        ' FACTION 1 is the night shift, matching the label chosen in Controle_Localiser; every
        ' other value uses the day rules.
        If Me.ClasseGestion.Enregistrement.FACTION = 1 Then
            Return f_Valide_Date_Debut_Pause_Nuit(l_dteBox, p_Date)
        Else
            Return f_Valide_Date_Debut_Pause_Autre(l_dteBox, p_Date)
        End If

    End Function

    ''' <summary> Valide la saisie de la date début d'une pause horaire pour une faction de nuit </summary>
    ''' <param name="p_Ctl">Control en cours de validation</param>
    ''' <param name="p_Date">Date en cours de validation dans le controle</param>
    ''' <returns>Booléen validant ou non la saisie</returns>
    Private Function f_Valide_Date_Debut_Pause_Nuit(ByVal p_Ctl As CalreVo.Controls.VSDateTimeBox, ByVal p_Date As DateTime) As Boolean

        Dim l_dtePauseFin As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls.Item("dte_Pause_Fin_" & p_Ctl.Tag), CalreVo.Controls.VSDateTimeBox)
        Dim l_chkSuivant As CheckBox = Nothing
        Dim l_dtePauseDebutSuivant As CalreVo.Controls.VSDateTimeBox = Nothing
        Dim l_IntTag = CInt(p_Ctl.Tag)
        If l_IntTag < 4 Then
            l_chkSuivant = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & (l_IntTag + 1).ToString), CheckBox)
            l_dtePauseDebutSuivant = DirectCast(Me.grp_Pause.Controls("dte_Pause_Debut_" & (l_IntTag + 1).ToString), CalreVo.Controls.VSDateTimeBox)
        End If

        ' --- Test de la date de pause debut
        If l_dtePauseFin Is Nothing Then
            Return False
        End If

        Dim l_timDate As TimeSpan = Me.f_ToTimeSpan(p_Date)

        'Vérification que l'heure rentrée est dans la faction
        If Not f_Controle_Heure_Plage_Nuit(l_timDate) Then
            Return False
        End If

        ' There are three bands. A time strictly between the night-end and night-start constants
        ' is rejected. A time at or after night start is accepted without further checks. A time
        ' at or before night end gets the checks below.
        If l_timDate < Me.CONST_H_D_NUIT AndAlso l_timDate > Me.CONST_H_F_NUIT Then
            p_Ctl.BoxBackColor = Color.LightSalmon
            Me.f_Affiche_ToolTip(p_Ctl, Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3197", "L'heure n'est pas inclue dans la limite de 19h00 - 07h00 pour une faction de nuit"))
            Return False
        ElseIf l_timDate >= Me.CONST_H_D_NUIT Then

        ElseIf l_timDate <= Me.CONST_H_F_NUIT Then
            ' Verif avec heure debut de l'heure saisie et l'heure de fin de la faction
            If p_Date >= Me.dte_Fin_Faction.BoxDate() Then
                p_Ctl.BoxBackColor = Color.LightSalmon
                Me.f_Affiche_ToolTip(p_Ctl, Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3198", "L'heure de fin de la faction est inférieure à l'heure saisie"))
                Return False
            End If
            ' verif avec l'heure de fin de la plage horaire
            If p_Date >= l_dtePauseFin.BoxDate Then
                ' When the start reaches the break's end, the end is pushed to start + 15 min.
                ' That happens only if the new end stays before the shift end and before the next
                ' break's start (when that break is checked). For example, start 02:00, end 01:30
                ' and shift end 06:00 give a new end of 02:15. Break 4 has no next checkbox, so
                ' its end is never pushed.
                If p_Date.AddMinutes(15) < Me.dte_Fin_Faction.BoxDate Then
                    If Not l_chkSuivant Is Nothing Then
                        If (Not l_chkSuivant.Checked OrElse p_Date.AddMinutes(15) < l_dtePauseDebutSuivant.BoxDate) Then
                            l_dtePauseFin.BoxDate = p_Date.AddMinutes(15)
                        Else
                            p_Ctl.BoxBackColor = Color.LightSalmon
                            Me.f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2995", _
                                                                                "L'heure de fin de la pause %1 est supérieure à l'heure de début de la pause %2", _
                                                                                p_Ctl.Tag, p_Ctl.Tag + 1))
                            Return False
                        End If

                    End If
                Else
                    p_Ctl.BoxBackColor = Color.LightSalmon
                    Me.f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2996", _
                                                                     "L'heure de fin de la pause %1 est supérieure à l'heure de fin de la faction", _
                                                                     p_Ctl.Tag))
                    Return False
                End If
            End If
            ' The white background is restored only in the after-midnight band.
            p_Ctl.BoxBackColor = Color.White
        End If

        Return True
    End Function

    ''' <summary> Valide la saisie de la date début pour une pause </summary>
    ''' <param name="p_Ctl">Control en cours de validation</param>
    ''' <param name="p_Date">Date en cours de validation dans le controle</param>
    ''' <returns>Booléen validant ou non la saisie</returns>
    Private Function f_Valide_Date_Debut_Pause_Autre(ByVal p_Ctl As CalreVo.Controls.VSDateTimeBox, ByVal p_Date As DateTime) As Boolean
        Return True
    End Function

    ''' <summary> Valide la saisie de la date fin pour une pause </summary>
    ''' <param name="p_Ctl">Control en cours de validation</param>
    ''' <param name="p_Date">Date en cours de validation dans le controle</param>
    ''' <returns>Booléen validant ou non la saisie</returns>
    ''' <remarks>Utilisé lors de la validation d'une date pause fin sur le controle et avant la mise à jour des données de saisie</remarks>
    Private Function f_Valide_Date_Fin_Pause(ByVal p_Ctl As Control, ByVal p_Date As DateTime) As Boolean
        Dim l_dteBox As CalreVo.Controls.VSDateTimeBox
        If p_Ctl.GetType Is GetType(CalreVo.Controls.VSDateTimeBox) Then
            l_dteBox = DirectCast(p_Ctl, CalreVo.Controls.VSDateTimeBox)
        Else
            Return False
        End If

        If Me.ClasseGestion.Enregistrement.FACTION = 1 Then
            Return f_Valide_Date_Fin_Pause_Nuit(l_dteBox, p_Date)
        Else
            Return f_Valide_Date_Fin_Pause_Autre(l_dteBox, p_Date)
        End If

    End Function

    ''' <summary> Valide la saisie de la date fin pour une pause avec une faction de nuit </summary>
    ''' <param name="p_Ctl">Control en cours de validation</param>
    ''' <param name="p_Date">Date en cours de validation dans le controle</param>
    ''' <returns>Booléen validant ou non la saisie</returns>
    Private Function f_Valide_Date_Fin_Pause_Nuit(ByVal p_Ctl As CalreVo.Controls.VSDateTimeBox, ByVal p_Date As DateTime) As Boolean
        Return True
    End Function

    ''' <summary> Valide la saisie de la date fin pour une pause </summary>
    ''' <param name="p_Ctl">Control en cours de validation</param>
    ''' <param name="p_Date">Date en cours de validation dans le controle</param>
    ''' <returns>Booléen validant ou non la saisie</returns>
    Private Function f_Valide_Date_Fin_Pause_Autre(ByVal p_Ctl As CalreVo.Controls.VSDateTimeBox, ByVal p_Date As DateTime) As Boolean

        Dim l_chkSuivant As CheckBox = Nothing
        Dim l_dtePauseDebutSuivant As CalreVo.Controls.VSDateTimeBox = Nothing
        Dim l_IntTag = CInt(p_Ctl.Tag)
        If l_IntTag < 4 Then
            l_dtePauseDebutSuivant = DirectCast(Me.grp_Pause.Controls("dte_Pause_Debut_" & (l_IntTag + 1).ToString), CalreVo.Controls.VSDateTimeBox)
            l_chkSuivant = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & (l_IntTag + 1).ToString), CheckBox)
        End If

        Dim l_dtePauseFin As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Fin_" & l_IntTag.ToString), CalreVo.Controls.VSDateTimeBox)
        Dim l_dtePauseDebut As CalreVo.Controls.VSDateTimeBox = DirectCast(Me.grp_Pause.Controls("dte_Pause_Debut_" & l_IntTag.ToString), CalreVo.Controls.VSDateTimeBox)

        Dim l_Dte_FactionFin As TimeSpan = Me.f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate)
        Dim l_Dte_PauseFin As TimeSpan = Me.f_ToTimeSpan(p_Date)

        ' The colour is reset first, so a passing value clears an earlier error colour.
        l_dtePauseFin.BoxBackColor = Color.White

        'Verifie que la date de fin est supérieure à l'heure de fin de faction
        If l_Dte_PauseFin >= l_Dte_FactionFin AndAlso _
           l_Dte_FactionFin.TotalMinutes > 0 Then
            l_dtePauseFin.BoxBackColor = Color.LightSalmon
            Me.f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2997", "L'heure de fin de la faction est inférieure à l'heure saisie."))
            Return False
        Else 'Verifie que la date de fin est supérieure début de pause
            ' The end must be strictly after the break start. For example, a break from 10:00 to
            ' 10:00 is rejected.
            If l_Dte_PauseFin <= Me.f_ToTimeSpan(l_dtePauseDebut.BoxDate) Then
                l_dtePauseFin.BoxBackColor = Color.LightSalmon

                Me.f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2998", _
                                                                "L'heure de début de la pause %1 est supérieure à l'heure saisie.", _
                                                                l_IntTag))
                Return False
            ElseIf Not l_chkSuivant Is Nothing AndAlso _
                   l_chkSuivant.Checked AndAlso _
                   l_Dte_PauseFin >= Me.f_ToTimeSpan(l_dtePauseDebutSuivant.BoxDate) Then
                l_dtePauseFin.BoxBackColor = Color.LightSalmon

                Me.f_Affiche_ToolTip(p_Ctl, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2999", _
                                                                                                        "L'heure de début de la pause %1 est inférieure à l'heure saisie.", _
                                                                                                        l_IntTag + 1))
                Return False

            End If
        End If

        Return True

    End Function

    ''' <summary>Le controle est une faction de Nuit -19h00 07h00</summary>
    ''' <param name="p_TimeCtl">l'heure a valider</param>
    ''' <returns>[true, false]</returns>
    Private Function f_Controle_Heure_Plage_Nuit(ByVal p_TimeCtl As TimeSpan) As Boolean
        ' 00:00 is always accepted. Otherwise the time must be after both night start and the
        ' shift start, or before both night end and the shift end.
        If p_TimeCtl.TotalMinutes = 0 Then
            Return True
        ElseIf p_TimeCtl > Me.CONST_H_D_NUIT AndAlso p_TimeCtl > Me.f_ToTimeSpan(Me.dte_Debut_Faction.BoxDate) Then
            Return True
        ElseIf p_TimeCtl < Me.CONST_H_F_NUIT AndAlso p_TimeCtl < Me.f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>Le controle est une faction Autre</summary>
    ''' <param name="p_TimeCtl">l'heure a valider</param>
    ''' <returns>[true, false]</returns>
    Private Function f_Controle_Heure_Plage_Autre(ByVal p_TimeCtl As TimeSpan) As Boolean
        ' The bounds are strict: times equal to the shift start or end are rejected, and 00:00 is
        ' always accepted.
        If p_TimeCtl.TotalMinutes = 0 Then
            Return True
        ElseIf p_TimeCtl > Me.f_ToTimeSpan(Me.dte_Debut_Faction.BoxDate) AndAlso p_TimeCtl < Me.f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>Conversion de la date en heure</summary>
    ''' <param name="p_Dte">Date à convertir</param>
    ''' <returns>Type Heure</returns>
    Private Function f_ToTimeSpan(ByVal p_Dte As DateTime) As TimeSpan
        ' The date and milliseconds are dropped. For example, 22:30:15.500 on any date becomes
        ' 22:30:15, so a time after midnight compares smaller than an evening time.
        Return New TimeSpan(p_Dte.Hour, p_Dte.Minute, p_Dte.Second)
    End Function

#Region "Validation du value Saisie"

    ''' <summary>Evènement sur la modification de la saisie de l'heure de début de la faction</summary>
    ''' <param name="sender">Controle date box</param>
    ''' <param name="e">Paramètres standard</param>
    ''' <remarks>La fonction "Valide_Date_Debut_Faction" est lancée pour valider la saisie</remarks>
    Private Sub dte_Debut_Faction_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles dte_Debut_Faction.ValidatingValue
        Dim l_strMessage As String = String.Empty
        ' A value that passes is written straight into ClasseGestion, so the record follows the
        ' edit before Controle_Sauvegarde runs.
        If Not f_Valide_Date_Debut_Faction(CType(e.Value, DateTime), l_strMessage) Then
            dte_Debut_Faction.BoxBackColor = Color.LightSalmon
            e.Cancel = True

            Me.f_Affiche_ToolTip(dte_Debut_Faction, l_strMessage)
        Else
            ' Sauvegarde en mémoire de la valeur saisie
            Me.ClasseGestion.DP_HEURE_DEBUT_FACTION = f_ToTimeSpan(CType(e.Value, DateTime))
            dte_Debut_Faction.BoxBackColor = Color.White
        End If
    End Sub

    Private Sub dte_Fin_Faction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dte_Fin_Faction.Click

    End Sub

    ''' <summary>Evènement sur la modification de la saisie de l'heure de fin de la faction</summary>
    ''' <param name="sender">Controle date box</param>
    ''' <param name="e">Paramètres standard</param>
    ''' <remarks>La fonction "Valide_Date_Fin_Faction" est lancée pour valider la saisie</remarks>
    Private Sub dte_Fin_Faction_ValidatingValue(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles dte_Fin_Faction.ValidatingValue
        Dim l_strMessage As String = String.Empty
        If Not f_Valide_Date_Fin_Faction(CType(e.Value, DateTime), l_strMessage) Then
            dte_Fin_Faction.BoxBackColor = Color.LightSalmon
            e.Cancel = True
            Me.f_Affiche_ToolTip(dte_Fin_Faction, l_strMessage)
        Else
            Me.ClasseGestion.DP_HEURE_FIN_FACTION = Me.f_ToTimeSpan(CType(e.Value, DateTime))
            Me.dte_Fin_Faction.BoxBackColor = Color.White
        End If
    End Sub

    ''' <summary>Evènement sur la modification de la saisie de l'heure de début d'une pause</summary>
    ''' <param name="sender">Controle date box</param>
    ''' <param name="e">Paramètres standard</param>
    ''' <remarks>La fonction "Valide_Date_Debut_Pause" est lancée pour valider la saisie</remarks>
    Private Sub dte_Pause_Debut_ValidatingValue(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles dte_Pause_Debut_4.ValidatingValue, _
                                                                                                  dte_Pause_Debut_1.ValidatingValue, _
                                                                                                  dte_Pause_Debut_2.ValidatingValue, _
                                                                                                  dte_Pause_Debut_3.ValidatingValue

        ' The break number comes from the sender's Tag.
        Dim l_strTagPause As Integer = CInt(DirectCast(sender, CalreVo.Controls.VSDateTimeBox).Tag)
        Dim l_strVSMasql As CheckBox = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & l_strTagPause.ToString), CheckBox)
        ' The start of an unchecked break is neither checked nor stored. It is stored only if the
        ' record's flag is already active, so a newly checked break's start reaches the record
        ' only through Controle_Sauvegarde.
        If l_strVSMasql.Checked Then
            If Not f_Valide_Date_Debut_Pause(sender, CType(e.Value, DateTime)) Then
                e.Cancel = True
            Else
                Select Case l_strTagPause
                    Case 1
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_1_ACTIVE Then Me.ClasseGestion.DP_HEURE_DEBUT_PAUSE_1 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                    Case 2
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_2_ACTIVE Then Me.ClasseGestion.DP_HEURE_DEBUT_PAUSE_2 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                    Case 3
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_3_ACTIVE Then Me.ClasseGestion.DP_HEURE_DEBUT_PAUSE_3 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                    Case 4
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_4_ACTIVE Then Me.ClasseGestion.DP_HEURE_DEBUT_PAUSE_4 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                End Select
            End If
        End If
    End Sub

    ''' <summary>Evènement sur la modification de la saisie de l'heure de fin d'une pause</summary>
    ''' <param name="sender">Controle date box</param>
    ''' <param name="e">Paramètres standard</param>
    ''' <remarks>La fonction "Valide_Date_Fin_Pause" est lancée pour valider la saisie</remarks>
    Private Sub dte_Pause_Fin_ValidatingValue(ByVal sender As Object, _
                                              ByVal e As CalreVo.Controls.VSCancelEventArgs) _
        Handles dte_Pause_Fin_1.ValidatingValue, _
                dte_Pause_Fin_2.ValidatingValue, _
                dte_Pause_Fin_3.ValidatingValue, _
                dte_Pause_Fin_4.ValidatingValue

        Dim l_strTagPause As Integer = CInt(DirectCast(sender, CalreVo.Controls.VSDateTimeBox).Tag)
        Dim l_strVSMasql As CheckBox = DirectCast(Me.grp_Pause.Controls("chk_Pause_" & l_strTagPause.ToString), CheckBox)
        If l_strVSMasql.Checked Then
            If Not f_Valide_Date_Fin_Pause(sender, CType(e.Value, DateTime)) Then
                e.Cancel = True
            Else
                Select Case l_strTagPause
                    Case 1
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_1_ACTIVE Then Me.ClasseGestion.DP_HEURE_FIN_PAUSE_1 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                    Case 2
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_2_ACTIVE Then Me.ClasseGestion.DP_HEURE_FIN_PAUSE_2 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                    Case 3
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_3_ACTIVE Then Me.ClasseGestion.DP_HEURE_FIN_PAUSE_3 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                    Case 4
                        If Me.ClasseGestion.Enregistrement.FLAG_PAUSE_4_ACTIVE Then Me.ClasseGestion.DP_HEURE_FIN_PAUSE_4 = Me.f_ToTimeSpan(CType(e.Value, DateTime))
                End Select
            End If
        End If

        If Not e.Cancel Then DirectCast(sender, CalreVo.Controls.VSDateTimeBox).BoxBackColor = Color.White
    End Sub

    ''' <summary>
    ''' Permet de valide la saisie de la date début de la faction
    ''' </summary>
    Private Function f_Valide_Date_Debut_Faction(ByVal p_Dte As DateTime, _
                                                  ByRef p_strMessage As String) As Boolean

        ' --- Test de la date de début de faction
        Dim l_Dte_Debut_Faction As TimeSpan = f_ToTimeSpan(p_Dte)
        p_strMessage = String.Empty

        ' The night evening band runs from the night-start constant up to w_refMinuit. The start
        ' is rejected only if the end, or the start of break 1, is also in the evening and
        ' earlier. An end after midnight is smaller than night start, so it skips the first test.
        If Me.ClasseGestion.Enregistrement.FACTION = 1 AndAlso _
           (l_Dte_Debut_Faction >= Me.CONST_H_D_NUIT AndAlso _
                l_Dte_Debut_Faction < Me.w_refMinuit) Then
            '--- HEURE TOMBE DANS LA TRANCHE DU SOIR
            'Verifie si l'heure de fin de la fin de faction est supérieure à 19h00
            If f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate) > Me.CONST_H_D_NUIT AndAlso l_Dte_Debut_Faction > f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3198", "L'heure de fin de la faction est inférieure à l'heure saisie")
                Return False
            End If
            'sinon on verifie avec la premiere plage de pause
            If f_ToTimeSpan(Me.dte_Pause_Debut_1.BoxDate) > Me.CONST_H_D_NUIT AndAlso l_Dte_Debut_Faction > f_ToTimeSpan(Me.dte_Pause_Debut_1.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3199", "L'heure de début de la pause 1 est inférieure à l'heure saisie")
                Return False
            End If
        Else
            '--- HEURE INF 19h00
            'Verifie si l'heure de fin de faction est inférieure à l'heure saisie

            If f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate).TotalMinutes > 0 AndAlso l_Dte_Debut_Faction > f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3198", "L'heure de fin de la faction est inférieure à l'heure saisie")
                Return False
            End If
            'sinon on verifie avec la premiere plage de pause
            If Me.chk_Pause_1.Checked Then
                If f_ToTimeSpan(Me.dte_Fin_Faction.BoxDate).TotalMinutes > 0 AndAlso l_Dte_Debut_Faction > f_ToTimeSpan(Me.dte_Pause_Debut_1.BoxDate) Then
                    p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3199", "L'heure de début de la pause 1 est inférieure à l'heure saisie")
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Permet de valider la saisie de la date fin de faction
    ''' </summary>
    ''' <param name="p_Dte">heure a controler</param>
    ''' <returns>[true, false]</returns>
    Private Function f_Valide_Date_Fin_Faction(ByVal p_Dte As DateTime, _
                                               ByRef p_strMessage As String) As Boolean
        ' --- Test de la date de fin de faction
        Dim l_Dte_Fin_Faction As TimeSpan = f_ToTimeSpan(p_Dte)
        p_strMessage = String.Empty

        ' The night morning band runs from just after w_refZero up to the night-end constant. The
        ' end is checked against the start and then against the ends of breaks 4 down to 1, but
        ' only those ends that also fall before night end. The first failure is reported with its
        ' break number.
        If Me.ClasseGestion.Enregistrement.FACTION = 1 AndAlso _
           (l_Dte_Fin_Faction <= Me.CONST_H_F_NUIT AndAlso _
                l_Dte_Fin_Faction > w_refZero) Then
            '--- HEURE TOMBE DANS LA TRANCHE DU MATIN
            'Verifie si l'heure de début de faction est supérieure à l'heure saisie
            If f_ToTimeSpan(Me.dte_Debut_Faction.BoxDate) < Me.CONST_H_F_NUIT AndAlso _
                l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Debut_Faction.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3000", "L'heure de debut de la faction est supérieure à l'heure saisie", 4)
                Return False
            End If
            If Me.chk_Pause_4.Checked AndAlso f_ToTimeSpan(Me.dte_Pause_Fin_4.BoxDate) < Me.CONST_H_F_NUIT AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_4.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 4)
                Return False
            End If
            If Me.chk_Pause_3.Checked AndAlso f_ToTimeSpan(Me.dte_Pause_Fin_3.BoxDate) < Me.CONST_H_F_NUIT AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_3.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 3)
                Return False
            End If
            If Me.chk_Pause_2.Checked AndAlso f_ToTimeSpan(Me.dte_Pause_Fin_2.BoxDate) < Me.CONST_H_F_NUIT AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_2.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 2)
                Return False
            End If
            If Me.chk_Pause_1.Checked AndAlso f_ToTimeSpan(Me.dte_Pause_Fin_1.BoxDate) < Me.CONST_H_F_NUIT AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_1.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 1)
                Return False
            End If
        Else
            ' Day rule: an end equal to the start or to a break end is accepted. Breaks are
            ' checked from 4 down to 1, so the highest failing break is reported.
            If l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Debut_Faction.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3000", "L'heure de debut de la faction est supérieure à l'heure saisie", 4)
                Return False
            End If
            If Me.chk_Pause_4.Checked AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_4.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 4)
                Return False
            End If
            If Me.chk_Pause_3.Checked AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_3.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 3)
                Return False
            End If
            If Me.chk_Pause_2.Checked AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_2.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 2)
                Return False
            End If
            If Me.chk_Pause_1.Checked AndAlso l_Dte_Fin_Faction < f_ToTimeSpan(Me.dte_Pause_Fin_1.BoxDate) Then
                p_strMessage = Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3001", "L'heure de fin de la pause %1 est supérieure à l'heure saisie", 1)
                Return False
            End If
        End If

        Return True
    End Function
#End Region

#End Region

#Region "Actions internes"

    ''' <summary>Actualise la taille du controle en fonction du nombre de plages visible</summary>
    Private Sub f_Actualise_Taille()

        ' At 4 breaks the height is fixed and the scroller hidden; the group height is left to
        ' Controle_Agencer.
        If _nbPausesVisible = 4 Then
            Me.Height = 165
            Me.scroller.Visible = False
        Else
            ' Example: 2 breaks give a scroller of 22 + 36 + 5 = 63 and a group of 73; 1 break
            ' gives 45 and 55.
            Me.scroller.Height = 22 + (_nbPausesVisible * 18) + 5
            Me.grp_Pause.Height = Me.scroller.Height + 10
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Shows a two-row window: Value and Value + 1 are shown, Value - 1 and Value + 2 are hidden.
    ''' For example, Value 2 hides break 1, puts 2 on top and 3 below, and hides 4. p_blnInit is
    ''' False, so the entered times are kept.
    ''' </summary>
    Private Sub scroller_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scroller.ValueChanged
        If scroller.Value > 1 Then
            f_Affiche_Plage_Pause(scroller.Value - 1, False, False)
        End If
        f_Affiche_Plage_Pause(scroller.Value, True, False)
        If scroller.Value < 4 Then
            f_Affiche_Plage_Pause(scroller.Value + 1, True, False)
        End If
        If scroller.Value < 3 Then
            f_Affiche_Plage_Pause(scroller.Value + 2, False, False)
        End If

    End Sub

End Class
