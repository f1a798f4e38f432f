''' <summary>
''' Petit formulaire de choix d'une date dans un calendrier. Sans boutons (ButtonsVisible à False),
''' un clic sur un jour ferme le formulaire avec OK ; avec boutons, OK valide et Annuler (ou
''' Échap) abandonne. CurrentDate donne la date choisie.
''' </summary>
Public Class VSPickerCalendar
    Inherits System.Windows.Forms.Form

#Region "Déclarations"

    Private WithEvents _oCalendrier As MonthCalendar
    Private WithEvents _btnOK As Button
    Private WithEvents _btnAnnuler As Button
    Private _pnlBoutons As FlowLayoutPanel

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        _oCalendrier = New MonthCalendar
        _btnOK = New Button
        _btnAnnuler = New Button
        _pnlBoutons = New FlowLayoutPanel
        Me.SuspendLayout()
        _oCalendrier.Location = New Point(0, 0)
        _oCalendrier.MaxSelectionCount = 1
        _oCalendrier.Name = "Calendrier"
        _btnOK.Text = "OK"
        _btnOK.DialogResult = DialogResult.OK
        _btnAnnuler.Text = "Annuler"
        _btnAnnuler.DialogResult = DialogResult.Cancel
        _pnlBoutons.FlowDirection = FlowDirection.RightToLeft
        _pnlBoutons.Dock = DockStyle.Bottom
        _pnlBoutons.Height = _btnOK.Height + 8
        _pnlBoutons.Controls.Add(_btnAnnuler)
        _pnlBoutons.Controls.Add(_btnOK)
        Me.Controls.Add(_oCalendrier)
        Me.Controls.Add(_pnlBoutons)
        Me.AcceptButton = _btnOK
        Me.CancelButton = _btnAnnuler
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.KeyPreview = True
        Me.Name = "VSPickerCalendar"
        Me.ClientSize = New Size(_oCalendrier.Width, _oCalendrier.Height + _pnlBoutons.Height)
        Me.ResumeLayout(False)
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Date choisie (sans heure).
    ''' </summary>
    Public Property CurrentDate() As Date
        Get
            ' With MaxSelectionCount set to 1, SelectionStart is the single selected day; .Date
            ' drops any time part.
            Return _oCalendrier.SelectionStart.Date
        End Get
        Set(ByVal Value As Date)
            ' The date is clamped to MinDate and MaxDate before SetDate because MonthCalendar
            ' rejects a date outside its range.
            If Value < _oCalendrier.MinDate Then Value = _oCalendrier.MinDate
            If Value > _oCalendrier.MaxDate Then Value = _oCalendrier.MaxDate
            _oCalendrier.SetDate(Value.Date)
        End Set
    End Property

    ''' <summary>
    ''' Boutons OK et Annuler ; sans eux, choisir un jour valide.
    ''' </summary>
    Public Property ButtonsVisible() As Boolean
        Get
            Return _pnlBoutons.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' The form height follows the panel: hidden buttons remove its height, so the form
            ' fits the calendar alone.
            _pnlBoutons.Visible = Value
            Me.ClientSize = New Size(_oCalendrier.Width, _oCalendrier.Height + If(Value, _pnlBoutons.Height, 0))
        End Set
    End Property

    Public Property ShowWeekNumbers() As Boolean
        Get
            Return _oCalendrier.ShowWeekNumbers
        End Get
        Set(ByVal Value As Boolean)
            _oCalendrier.ShowWeekNumbers = Value
        End Set
    End Property

    ''' <summary>
    ''' Bornes du calendrier, ramenées à celles qu'il accepte.
    ''' </summary>
    Public Sub Definir_Bornes(ByVal p_dteMin As Date, ByVal p_dteMax As Date)
        ' The bounds are first brought within the range that DateTimePicker accepts.
        If p_dteMin < DateTimePicker.MinimumDateTime Then p_dteMin = DateTimePicker.MinimumDateTime
        If p_dteMax > DateTimePicker.MaximumDateTime Then p_dteMax = DateTimePicker.MaximumDateTime
        ' If the range is inverted after clamping, the current bounds are kept unchanged.
        If p_dteMax < p_dteMin Then Exit Sub
        _oCalendrier.MinDate = p_dteMin.Date
        _oCalendrier.MaxDate = p_dteMax.Date
    End Sub

#End Region

#Region "Evènements"

    Private Sub _oCalendrier_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles _oCalendrier.DateSelected
        ' Setting DialogResult closes a modal form, so this happens only without buttons; with
        ' buttons, a click just moves the selection.
        If Not _pnlBoutons.Visible Then Me.DialogResult = DialogResult.OK
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' KeyPreview makes the form see keys first, so Escape and Enter still close it when the
        ' buttons are hidden.
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
        ElseIf e.KeyCode = Keys.Enter Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

#End Region

End Class
