''' <summary>
''' Provides a percentage bar that the user sets with the mouse, wrapping the progress bar
''' prgProgression and drawing tick marks at 25, 50 and 75 percent of its width underneath it.
''' Pressing on the bar records the start X and raises Etat_Avancement_Start_Changing. Each move
''' with the left button held sets the value from the pointer position and raises
''' Etat_Avancement_Change. On release the value is set again, then Etat_Avancement_Change and
''' Etat_Avancement_End_Changing are raised in that order. If the pointer stayed within 5 pixels of
''' where it was pressed, the release snaps the value to 0, 25, 50, 75 or 100 using the click
''' thresholds.
''' </summary>
Public Class ctlBarreProgression

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        w_tabGrilleSub = New Short() {25, 50, 75}
        ' Click thresholds: below 18 snaps to 0, 18–37 to 25, 38–62 to 50, 63–79 to 75, and 80 or
        ' more to 100.
        w_tabGrilleClick = New Short() {18, 38, 63, 80}
    End Sub

    Private _blnActionEncours As Boolean
    Private _blnPrgDown As Boolean
    Private _blnPrgMouve As Boolean
    Private _intPositionInitiale As Integer
    Private _intEtat_Avancement As Integer
    Private w_tabGrilleClick() As Short
    Private w_tabGrilleSub() As Short

#Region "Déclaration des événements de la classe"
    Public Event Etat_Avancement_Change(ByRef sender As Object, ByVal e As System.EventArgs)
    Public Event Etat_Avancement_Start_Changing(ByRef sender As Object, ByVal e As System.EventArgs)
    Public Event Etat_Avancement_End_Changing(ByRef sender As Object, ByVal e As System.EventArgs)

#End Region

    Public Property Etat_Avancement() As Integer
        Get
            Return _intEtat_Avancement
        End Get
        Set(ByVal value As Integer)
            ' The stored value is not clamped, and ProgressBar.Value throws if given a value
            ' outside Minimum..Maximum. The mouse handlers only produce 0–100.
            _intEtat_Avancement = value
            If CalreVo.Kernel.SystemTools.WindowsVersion_IsVistaOrLater Then
                prgProgression.Value = _intEtat_Avancement
            Else
                ' Before Vista the bar displays three less than the stored value, floored at 0,
                ' while the getter still returns the unadjusted value.
                prgProgression.Value = Math.Max(_intEtat_Avancement - 3, 0)
            End If
        End Set
    End Property


    Public Property Valeur_Minimum() As Integer
        Get
            Return prgProgression.Minimum
        End Get
        Set(ByVal value As Integer)
            prgProgression.Minimum = value
        End Set
    End Property
    Public Property Valeur_Maximum() As Integer
        Get
            Return prgProgression.Maximum
        End Get
        Set(ByVal value As Integer)
            prgProgression.Maximum = value
        End Set
    End Property


    Private Sub ctlBarreProgression_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim l_Largeur_Zone As Integer = Me.Width
        ' Ticks start one pixel below the progress bar and are 5 pixels long.
        Dim l_Y_Repere As Integer = prgProgression.Height + 1
        Dim l_Position As Integer


        ' Pour les marquages standards.
        l_Position = CInt((Me.Width * w_tabGrilleSub(0) / 100) - 1)
        e.Graphics.DrawLine(Pens.Black, New Point(l_Position, l_Y_Repere), New Point(l_Position, l_Y_Repere + 5))

        l_Position = CInt((Me.Width * w_tabGrilleSub(1) / 100) - 1)
        e.Graphics.DrawLine(Pens.Black, New Point(l_Position, l_Y_Repere), New Point(l_Position, l_Y_Repere + 5))


        l_Position = CInt((Me.Width * w_tabGrilleSub(2) / 100) - 1)
        e.Graphics.DrawLine(Pens.Black, New Point(l_Position, l_Y_Repere), New Point(l_Position, l_Y_Repere + 5))

    End Sub


    Private Sub prgProgression_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prgProgression.MouseDown
        Dim l_CoordClick As Point

        l_CoordClick = e.Location

        If _blnActionEncours Then
            Return
        End If

        ' The press X is kept so that MouseMove can tell a drag from a simple click.
        _intPositionInitiale = e.Location.X
        _blnPrgDown = True
        ' Marque le début du changement de couleur de l'objet dans le diagramme.
        RaiseEvent Etat_Avancement_Start_Changing(Me, EventArgs.Empty)

    End Sub

    Private Sub prgProgressione_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prgProgression.MouseMove

        Dim l_CoordClick As Point
        Dim l_Etat_Avancement As Integer

        ' Indique si on est dans un mouvement avec les boutons de la souris enfoncés, 
        '   suite à une génération d'événement manuelle.
        If _blnActionEncours Or Not _blnPrgDown Then
            Return
        End If

        ' Teste si c'est bien le bouton de gauche qui est enfoncé.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            l_CoordClick = e.Location
            ' `/` is floating division, so the percentage is computed before rounding. Example: X
            ' = 90 on a 200-pixel bar gives 45. Positions past either edge are clamped to 0..100
            ' by this line and the next.
            l_Etat_Avancement = CInt(Math.Min(l_CoordClick.X / prgProgression.Width * 100, 100))
            l_Etat_Avancement = Math.Max(0, l_Etat_Avancement)

            ' A horizontal move of more than 5 pixels from the press point marks a drag, which
            ' turns off snapping on release.
            If Math.Abs(_intPositionInitiale - l_CoordClick.X) > 5 Then
                ' Il y a eu mouvement de la souris.
                _blnPrgMouve = True
            End If

            Etat_Avancement = l_Etat_Avancement

            ' Ici, on "Applique" la couleur dans le diagramme.
            RaiseEvent Etat_Avancement_Change(Me, EventArgs.Empty)

        End If
    End Sub

    Private Sub prgProgression_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prgProgression.MouseUp
        Dim l_CoordClick As Point
        Dim l_Etat_Avancement As Integer

        l_CoordClick = e.Location

        If _blnActionEncours Or Not _blnPrgDown Then
            Return
        End If

        l_Etat_Avancement = CInt(Math.Min(l_CoordClick.X / prgProgression.Width * 100, 100))
        l_Etat_Avancement = Math.Max(0, l_Etat_Avancement)

        ' The value is snapped only when there was no drag. For example, a click at 45 falls in
        ' 38–62 and becomes 50.
        If Not _blnPrgMouve Then
            If l_Etat_Avancement < w_tabGrilleClick(0) Then
                l_Etat_Avancement = 0
            ElseIf l_Etat_Avancement >= w_tabGrilleClick(0) AndAlso l_Etat_Avancement < w_tabGrilleClick(1) Then
                l_Etat_Avancement = w_tabGrilleSub(0)
            ElseIf l_Etat_Avancement >= w_tabGrilleClick(1) AndAlso l_Etat_Avancement < w_tabGrilleClick(2) Then
                l_Etat_Avancement = w_tabGrilleSub(1)
            ElseIf l_Etat_Avancement >= w_tabGrilleClick(2) AndAlso l_Etat_Avancement < w_tabGrilleClick(3) Then
                l_Etat_Avancement = w_tabGrilleSub(2)
            Else
                l_Etat_Avancement = 100
            End If
        End If

        ' The drag flag is cleared so that the next gesture starts as a click.
        _blnPrgMouve = False

        Etat_Avancement = l_Etat_Avancement

        ' Ici, on "Applique" la couleur dans le diagramme.
        RaiseEvent Etat_Avancement_Change(Me, EventArgs.Empty)
        ' Fin de l'action.
        RaiseEvent Etat_Avancement_End_Changing(Me, EventArgs.Empty)

    End Sub

    Private Sub prgProgression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles prgProgression.Click
    End Sub

End Class
