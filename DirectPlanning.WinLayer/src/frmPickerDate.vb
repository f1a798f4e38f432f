' Shows a calendar date picker that is limited to the MinDate–MaxDate range set by the caller.
' Load places a default date inside that range and sets the window title. Moving the mouse over
' the calendar moves the selection, and each change updates DateChoisie and the title. Clicking a
' date ends the dialog with OK. _Formulaire_Charge stays False until Load finishes, so selection
' changes made during Load are not taken as the user's choice.
Imports CalreVo.Kernel

Public Class frmPickerDate
    Dim _MinDate As Date
    Dim _MaxDate As Date
    Dim _DateChoisie As Date

#Region "Properties"
    Public Property MinDate() As Date
        Get
            Return _MinDate
        End Get
        Set(ByVal value As Date)
            _MinDate = value
        End Set
    End Property

    Public Property MaxDate() As Date
        Get
            Return _MaxDate
        End Get
        Set(ByVal value As Date)
            _MaxDate = value
        End Set
    End Property

    Public Property DateChoisie() As Date
        Get
            Return _DateChoisie
        End Get
        Set(ByVal value As Date)
            _DateChoisie = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Becomes True only at the end of Load; the DateChanged and DateSelected handlers do nothing
    ''' before then.
    ''' </summary>
    Dim _Formulaire_Charge As Boolean = False
    Dim _oLocal As ClaLocalisation
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' _oLocal supplies the title text that Load and DateChanged build.
    ''' </summary>
    Public Sub New(ByRef p_oLocal As ClaLocalisation)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _oLocal = p_oLocal
    End Sub

    Private Sub frmPickerDate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Pulls the form back inside the primary screen's work area; for example, a 200-wide form
        ' at Left 1800 on a 1920-wide area moves to Left 1720.
        If Me.Left + Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then
            Me.Left = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        End If
        If Me.Top + Me.Height > Screen.PrimaryScreen.WorkingArea.Height Then
            Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            ' Escape only hides the form; it leaves DialogResult unset, unlike the Cancel button.
            Me.Hide()
        End If
    End Sub

    Private Sub frmPickerDate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Dim _DateQuery As Date

        Width = Dat_Saisie.Width + 24
        Height = Dat_Saisie.Height + 80

        ' Clamps today into the range; for example, if MaxDate was ten days ago, the default
        ' becomes MaxDate.
        If MaxDate < Today Then
            _DateChoisie = MaxDate
        ElseIf MinDate > Today Then
            _DateChoisie = MinDate
        Else
            _DateChoisie = Today
        End If
        'Définit la plage de dates Min et Max
        _DateQuery = _DateChoisie.AddMonths(-1)
        ' The earlier date, one month back but not before MinDate, is selected before the final
        ' default date.
        If _DateQuery < MinDate Then _DateQuery = MinDate
        Dat_Saisie.MinDate = MinDate
        Dat_Saisie.MaxDate = MaxDate
        Dat_Saisie.SelectionStart = _DateQuery
        Dat_Saisie.SelectionEnd = _DateQuery
        'Définit la date par défaut
        Dat_Saisie.SelectionStart = _DateChoisie
        Dat_Saisie.SelectionEnd = _DateChoisie
        ' Change texte iHM
        Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#0004", "Aller au : %1", _DateChoisie.ToShortDateString)
        _Formulaire_Charge = True
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Dat_Saisie_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Dat_Saisie.DateChanged
        If _Formulaire_Charge = True Then
            _DateChoisie = e.Start
            ' Collapses any range to one day, so SelectionEnd always matches DateChoisie.
            Dat_Saisie.SelectionEnd = e.Start
            Me.Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#0004", "Aller au : %1", e.Start.ToShortDateString)
        End If
    End Sub

    Private Sub Dat_Saisie_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Dat_Saisie.DateSelected
        If _Formulaire_Charge = True Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Dat_Saisie_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Dat_Saisie.MouseMove
        Try
            ' Setting SelectionStart outside MinDate or MaxDate throws, and the empty Catch
            ' ignores that error.
            If Dat_Saisie.HitTest(e.X, e.Y).HitArea = MonthCalendar.HitArea.Date Then
                Dat_Saisie.SelectionStart = Dat_Saisie.HitTest(e.X, e.Y).Time
            End If
        Catch
        End Try
    End Sub
End Class
