' Handles the seven day rows of the week-template form, where each row has a "day type" checkbox
' and a "custom schedule" checkbox that the code keeps mutually exclusive. Clicking a box, its
' title label or its action button opens a picker dialog. The chosen code is stored through
' ClasseGestion.Definit_Jour, and the week display is reloaded. Day numbers come from control Tags
' and are one-based, while control name suffixes are zero-based, so day n maps to suffix n-1. The
' shared _blnCheckEnCours flag blocks re-entry while a handler runs.
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer
Imports ToolsCS.WinLayer
Imports ToolsCS.DataLayer
Partial Public Class frmDetailSemaineType
    Inherits frmAdvDetailRoot

    ''' <summary>
    ''' Day 1 targets lbl_JourType0, chk_JourType0, chk_HoraireX0 and btn_Action0. The action
    ''' button's visibility follows p_blnActif. Checkboxes are changed only when activating: the
    ''' day-type box is ticked and the custom-schedule box cleared. On deactivation the caller sets
    ''' Checked itself.
    ''' </summary>
    Private Sub f_Active_Jour_Type(ByVal p_intJour As Integer, ByVal p_blnActif As Boolean)
        Dim lbl_JourType As System.Windows.Forms.Label
        Dim chk_JourTypeActif As System.Windows.Forms.CheckBox
        Dim chk_JourHorairePersonnalise As System.Windows.Forms.CheckBox

        lbl_JourType = DirectCast(Me.Controls("lbl_JourType" & CStr(p_intJour - 1)), Label)
        chk_JourTypeActif = CType(Me.Controls("chk_JourType" & (p_intJour - 1)), System.Windows.Forms.CheckBox)
        chk_JourHorairePersonnalise = CType(Me.Controls("chk_HoraireX" & (p_intJour - 1)), System.Windows.Forms.CheckBox)

        Me.Controls("btn_Action" & (p_intJour - 1)).Visible = p_blnActif

        If p_blnActif Then
            chk_JourTypeActif.Checked = p_blnActif
            chk_JourHorairePersonnalise.Checked = Not p_blnActif
        End If

    End Sub

    ''' <summary>
    ''' Mirror of f_Active_Jour_Type for the custom-schedule side: it toggles
    ''' btn_HoraireX&lt;n-1&gt;, and on activation ticks chk_HoraireX and clears chk_JourType for
    ''' that day.
    ''' </summary>
    Private Sub f_Active_Jour_Horaire(ByVal p_intJour As Integer, ByVal p_blnActif As Boolean)
        Dim lbl_JourType As System.Windows.Forms.Label
        Dim chk_JourTypeActif As System.Windows.Forms.CheckBox
        Dim chk_JourHorairePersonnalise As System.Windows.Forms.CheckBox

        lbl_JourType = DirectCast(Me.Controls("lbl_JourType" & CStr(p_intJour - 1)), Label)
        chk_JourTypeActif = CType(Me.Controls("chk_JourType" & (p_intJour - 1)), System.Windows.Forms.CheckBox)
        chk_JourHorairePersonnalise = CType(Me.Controls("chk_HoraireX" & (p_intJour - 1)), System.Windows.Forms.CheckBox)

        Me.Controls("btn_HoraireX" & (p_intJour - 1)).Visible = p_blnActif
        If p_blnActif Then
            chk_JourTypeActif.Checked = Not p_blnActif
            chk_JourHorairePersonnalise.Checked = p_blnActif
        End If
    End Sub

    ''' <summary>
    ''' Opens the schedule editor as a modal dialog near the mouse. With p_blnNouveau it creates a
    ''' new record; otherwise it edits p_strCode. It returns the saved record's code on OK and an
    ''' empty string on cancel, and callers treat empty as "nothing chosen".
    ''' </summary>
    Private Function f_Affiche_Picker_Horaire_Type(ByVal p_strCode As String, ByVal p_blnNouveau As Boolean, ByVal p_intJour As Integer, ByVal p_blnAfficheAGauche As Boolean) As String
        Dim v_frmPicker As New frmDetailJourType(_oBag, _oPlanning, Nothing)
        v_frmPicker.Categorie = eJourType.Horaire
        v_frmPicker.CodeSemaine = ClasseGestion.Enregistrement.COD_SEMAINE_TYPE
        v_frmPicker.OptionAjout = p_intJour

        If p_blnNouveau Then
            v_frmPicker.Formulaire_Configurer(eModeSaisie.Creation, "")
        Else
            v_frmPicker.Formulaire_Configurer(eModeSaisie.Modification, p_strCode)
        End If


        ' Manual placement puts the form 15 px right of the cursor, or fully left of it with a 30
        ' px gap. For example, cursor X 500 and width 300 give Left = 500 - 30 - 300 = 170. Top
        ' centres the form vertically on the cursor.
        v_frmPicker.StartPosition = FormStartPosition.Manual
        If p_blnAfficheAGauche = False Then
            v_frmPicker.Left = Control.MousePosition.X + 15
        Else
            v_frmPicker.Left = Control.MousePosition.X - 30 - v_frmPicker.Width
        End If
        v_frmPicker.Top = Control.MousePosition.Y - (v_frmPicker.Height / 2)
        If v_frmPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            p_strCode = v_frmPicker.ClasseGestion.Enregistrement.COD_JOUR_TYPE
        Else
            p_strCode = String.Empty
        End If

        Return p_strCode
    End Function

    ''' <summary>
    ''' Opens the day-type list in selection mode, preselecting p_strCode. Unlike the schedule
    ''' picker, cancel returns p_strCode unchanged rather than an empty string.
    ''' </summary>
    Private Function f_Affiche_Picker_Jour_Type(ByVal p_strCode As String, ByVal p_blnPositionAGauche As Boolean) As String

        Dim v_frmPicker As New frmListeJoursType(_oBag, _oPlanning)
        v_frmPicker.Mode_Selection = True
        v_frmPicker.Formulaire_Initialiser()
        v_frmPicker.Formulaire_Configurer(eModeSaisie.Selection)
        v_frmPicker.Code_Jour_Selectionner = p_strCode

        v_frmPicker.StartPosition = FormStartPosition.Manual
        v_frmPicker.Top = Control.MousePosition.Y - (v_frmPicker.Height / 2)
        If p_blnPositionAGauche = False Then
            v_frmPicker.Left = Control.MousePosition.X + 15
        Else
            v_frmPicker.Left = Control.MousePosition.X - 30 - v_frmPicker.Width

        End If
        If v_frmPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Return v_frmPicker.Code_Jour_Selectionner
        Else
            Return p_strCode
        End If

    End Function

    ''' <summary>
    ''' p_blnJour selects what is stored: True for a day type, False for a custom schedule. An empty
    ''' p_strCodeJour clears the day. The reload afterwards makes the labels and boxes reflect the
    ''' new record.
    ''' </summary>
    Private Sub f_Change_Code_Jour_Type(ByVal p_intJour As Integer, ByVal p_strCodeJour As String, ByVal p_blnJour As Boolean)
        Dim v_strCodeOriginal As String = String.Empty
        Dim Editeur As dsCalendrier.SEMAINE_TYPERow = Nothing
        If ClasseGestion.EstCharger AndAlso Not ClasseGestion.Enregistrement Is Nothing AndAlso ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE").Length > 0 Then
            v_strCodeOriginal = CType(ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE"), String)
        End If
        ClasseGestion.Definit_Jour(p_intJour, p_blnJour, p_strCodeJour)
        f_Charger_Semaine_Courante()
    End Sub

    ''' <summary>
    ''' Reads column "J&lt;n&gt;_COD_JOUR_TYPE" of the current record, so day 3 reads
    ''' "J3_COD_JOUR_TYPE". It returns an empty string when nothing is loaded, there is no record,
    ''' or the value is empty. Both the day-type and the schedule buttons read this same column.
    ''' </summary>
    Private Function Recherche_Code_Jour_Type(ByVal p_intJour As Integer) As String
        Dim v_strCodeOriginal As String = String.Empty
        Dim Editeur As dsCalendrier.SEMAINE_TYPERow = Nothing
        If ClasseGestion.EstCharger AndAlso Not ClasseGestion.Enregistrement Is Nothing AndAlso ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE").Length > 0 Then
            v_strCodeOriginal = CType(ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE"), String)
        End If
        Return v_strCodeOriginal

    End Function

    Private Sub chk_JourType_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chk_JourType5.MouseUp, chk_JourType6.MouseUp, chk_JourType4.MouseUp, chk_JourType3.MouseUp, chk_JourType2.MouseUp, chk_JourType1.MouseUp, chk_JourType0.MouseUp
        Dim v_chkJour As System.Windows.Forms.CheckBox
        Dim v_intJour As Integer
        Dim v_strCodeTypeJour As String
        Dim v_strCodeJourOriginal As String = String.Empty
        Dim v_blnJourEstFerie As Boolean = False

        ' Guard against re-entry: label clicks call this handler directly, and setting Checked
        ' below must not start a second pass.
        If _blnCheckEnCours Then Exit Sub
        _blnCheckEnCours = True

        v_chkJour = DirectCast(sender, Windows.Forms.CheckBox)
        v_intJour = CType(v_chkJour.Tag, Integer)

        ' An unticked box means the user is assigning a day type; a ticked box means the user is
        ' removing it.
        If v_chkJour.Checked = False Then
            ' Gets any code already set for this day and its holiday flag, so an existing
            ' assignment can be cleared before the new one is written.
            v_strCodeJourOriginal = ClasseGestion.Est_Jour_Definit(v_intJour, v_strCodeJourOriginal, v_blnJourEstFerie)

            v_strCodeTypeJour = f_Affiche_Picker_Jour_Type(String.Empty, False)
            ' An empty choice leaves the day without a day type and hides its action button.
            If v_strCodeTypeJour.Trim.Length = 0 Then
                v_chkJour.Checked = False
                f_Active_Jour_Type(v_intJour, False)
            Else

                ' The day's previous assignment, possibly a custom schedule, is first blanked with
                ' its holiday flag before the new day-type code is stored.
                If v_strCodeJourOriginal.Trim.Length > 0 Then ClasseGestion.Definit_Jour(v_intJour, v_blnJourEstFerie, "")
                f_Change_Code_Jour_Type(v_intJour, v_strCodeTypeJour, True)
                f_Active_Jour_Type(v_intJour, True)
                v_chkJour.Checked = True
            End If
        Else
            ' Unticking clears the stored code for the day.
            f_Change_Code_Jour_Type(v_intJour, "", True)
            f_Active_Jour_Type(v_intJour, False)
            v_chkJour.Checked = False
        End If
        ' The flag must be reset on every path, or all day boxes would ignore further clicks.
        _blnCheckEnCours = False

    End Sub

    Private Sub chk_JourType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_JourType5.CheckedChanged, chk_JourType6.CheckedChanged, chk_JourType4.CheckedChanged, chk_JourType3.CheckedChanged, chk_JourType2.CheckedChanged, chk_JourType1.CheckedChanged, chk_JourType0.CheckedChanged
    End Sub


    ''' <summary>
    ''' Clicking a title label acts like clicking its checkbox. The label Tag minus one gives the
    ''' checkbox suffix, and nothing happens when that checkbox is disabled.
    ''' </summary>
    Private Sub lbl_Titre_JourType_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Titre_JourType_0.Click, lbl_Titre_JourType_1.Click, lbl_Titre_JourType_2.Click, lbl_Titre_JourType_3.Click, lbl_Titre_JourType_4.Click, lbl_Titre_JourType_5.Click, lbl_Titre_JourType_6.Click
        Dim v_strIndex As String = "chk_JourType" & (DirectCast(sender, Label).Tag - 1)

        If CType(Me.Controls(v_strIndex), CheckBox).Enabled Then
            chk_JourType_MouseUp(CType(Me.Controls(v_strIndex), CheckBox), e)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as chk_JourType_MouseUp, but it opens the schedule editor in creation mode and
    ''' stores the result with p_blnJour = False.
    ''' </summary>
    Private Sub chk_HoraireX0_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chk_HoraireX0.MouseUp, chk_HoraireX1.MouseUp, chk_HoraireX2.MouseUp, chk_HoraireX3.MouseUp, chk_HoraireX4.MouseUp, chk_HoraireX5.MouseUp, chk_HoraireX6.MouseUp
        Dim v_chkJour As System.Windows.Forms.CheckBox
        Dim v_intJour As Integer
        Dim v_strCodeHoraire As String

        If _blnCheckEnCours Then Exit Sub
        _blnCheckEnCours = True

        v_chkJour = DirectCast(sender, Windows.Forms.CheckBox)
        v_intJour = CType(v_chkJour.Tag, Integer)

        If v_chkJour.Checked = False Then
            v_strCodeHoraire = f_Affiche_Picker_Horaire_Type("", True, v_intJour, False)
            ' Cancel returns an empty code. The flag is reset before the early Exit Sub so later
            ' clicks are not blocked.
            If v_strCodeHoraire.Trim.Length = 0 Then
                v_chkJour.Checked = False
                f_Active_Jour_Horaire(v_intJour, False)
                _blnCheckEnCours = False
                Exit Sub
            End If

            f_Change_Code_Jour_Type(v_intJour, v_strCodeHoraire, False)
            f_Active_Jour_Horaire(v_intJour, True)
            v_chkJour.Checked = True

        Else
            f_Change_Code_Jour_Type(v_intJour, "", False)
            f_Active_Jour_Horaire(v_intJour, False)
            v_chkJour.Checked = False
        End If
        _blnCheckEnCours = False
    End Sub

    Private Sub chk_Horaire_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_HoraireX0.CheckedChanged, chk_HoraireX1.CheckedChanged, chk_HoraireX2.CheckedChanged, chk_HoraireX3.CheckedChanged, chk_HoraireX4.CheckedChanged, chk_HoraireX5.CheckedChanged, chk_HoraireX6.CheckedChanged
    End Sub


    ''' <summary>
    ''' Label-to-checkbox forwarding for the schedule column, using the same Tag minus one mapping
    ''' as the day-type labels.
    ''' </summary>
    Private Sub lbl_Titre_Horaire_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Titre_Horaire_0.Click, lbl_Titre_Horaire_1.Click, lbl_Titre_Horaire_2.Click, lbl_Titre_Horaire_3.Click, lbl_Titre_Horaire_4.Click, lbl_Titre_Horaire_5.Click, lbl_Titre_Horaire_6.Click
        Dim v_strIndex As String = "chk_HoraireX" & (DirectCast(sender, Label).Tag - 1)

        If CType(Me.Controls(v_strIndex), CheckBox).Enabled Then
            chk_HoraireX0_MouseUp(CType(Me.Controls(v_strIndex), CheckBox), e)
        End If
    End Sub

    ''' <summary>
    ''' Re-picks the day type for an active day, starting from the currently stored code. On cancel
    ''' the picker returns that same code, which is then written back.
    ''' </summary>
    Private Sub btn_Action0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Action6.Click, btn_Action5.Click, btn_Action4.Click, btn_Action3.Click, btn_Action2.Click, btn_Action1.Click, btn_Action0.Click
        Dim v_btnSouslAction As Button
        Dim v_intJour As Integer
        Dim v_strCodeJour As String = String.Empty

        Dim Editeur As dsCalendrier.SEMAINE_TYPERow = Nothing

        v_btnSouslAction = DirectCast(sender, Button)
        v_intJour = CType(v_btnSouslAction.Tag, Integer)
        v_strCodeJour = Me.Recherche_Code_Jour_Type(v_intJour)
        v_strCodeJour = f_Affiche_Picker_Jour_Type(v_strCodeJour, True)

        f_Change_Code_Jour_Type(v_intJour, v_strCodeJour, True)
    End Sub

    ''' <summary>
    ''' Edits the day's existing schedule record. The editor returns an empty string on cancel, so
    ''' nothing is stored in that case.
    ''' </summary>
    Private Sub btn_HoraireX0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_HoraireX6.Click, btn_HoraireX5.Click, btn_HoraireX4.Click, btn_HoraireX3.Click, btn_HoraireX2.Click, btn_HoraireX1.Click, btn_HoraireX0.Click
        Dim v_strCodeJour As String = String.Empty
        Dim v_intJour As Integer


        v_intJour = CType(DirectCast(sender, Button).Tag, Integer)

        v_strCodeJour = Me.Recherche_Code_Jour_Type(v_intJour)
        v_strCodeJour = f_Affiche_Picker_Horaire_Type(v_strCodeJour, False, v_intJour, True)
        If v_strCodeJour.Trim.Length > 0 Then
            f_Change_Code_Jour_Type(v_intJour, v_strCodeJour, False)
            f_Charger_Semaine_Courante()
        End If


    End Sub


    ''' <summary>
    ''' Opens the full day-type list. In selection mode it stays in selection; otherwise it opens
    ''' for creation with Cas_Emploi_Visible hidden. The dialog result is not used.
    ''' </summary>
    Private Sub btn_JoursType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_JoursType.Click
        Dim v_oFrm As New frmListeJoursType(_oBag, _oPlanning)
        v_oFrm.Formulaire_Initialiser()
        If _ModeSaisie = eModeSaisie.Selection Then
            v_oFrm.Formulaire_Configurer(eModeSaisie.Selection)
        Else
            v_oFrm.Cas_Emploi_Visible = False
            v_oFrm.Formulaire_Configurer(eModeSaisie.Creation)
        End If
        v_oFrm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Marks the Space key as handled on chk_JourType0 only; the other six boxes have no such
    ''' handler.
    ''' </summary>
    Private Sub chk_JourType0_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chk_JourType0.KeyDown
        If e.KeyCode = Keys.Space Then
            e.Handled = True
        End If
    End Sub
End Class
