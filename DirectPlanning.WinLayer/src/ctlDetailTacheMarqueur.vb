' Shows one marker of a task as a row: a coloured swatch, a label, an active checkbox, a link
' showing the current state, an information label and a note icon with a tooltip. The row is
' filled from a configuration row given to the constructor and from a state object passed to
' Actualiser, and the swatch is drawn from that configuration and the current active flag and
' state. User clicks and checkbox changes raise ClickMarqueur or DesactiveMarqueur, each carrying
' the marker number. A shared flag stops these events from firing while the code itself updates
' the controls. The pens and tooltip built in the constructor are released when the control is
' disposed.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Forms 
Imports System.Drawing 
Imports System.Drawing.Drawing2D 

Public Class ctlDetailTacheMarqueur

    'Marqueur d'une tâche
    '****************************************************************************************
    Private _RowConfig As dsConfigMarqueur0.CONFIG_MARQUEURRow
    ''' <summary>
    ''' Black dashed frame for an inactive marker whose inactive look is not shown; the gray solid
    ''' pen frames every other swatch.
    ''' </summary>
    Private _InvisiblePen As Drawing.Pen
    Private _VisiblePen As Drawing.Pen
    ''' <summary>
    ''' Current state number, used as an index into LABEL_ETAT, COULEUR_ETAT and MOTIF_ETAT of the
    ''' configuration row.
    ''' </summary>
    Private _shtEtat As Short
    Private _blnReadOnly As Boolean
    ''' <summary>
    ''' True while the code itself changes the controls, so the event handlers below return without
    ''' raising anything.
    ''' </summary>
    Private _blnMiseAjour_En_Cours As Boolean
    Private _toolTip As ToolTip
    '----------------------------------------------------------------------------------------
    Public Sub New(ByVal p_RowConfig As dsConfigMarqueur0.CONFIG_MARQUEURRow)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        _RowConfig = p_RowConfig

        ' For example, marker number 3 gives the control name "MARQUEUR_3".
        Name = "MARQUEUR_" & _RowConfig.NUM_MARQUEUR

        _InvisiblePen = New Pen(Color.Black)
        _InvisiblePen.DashStyle = DashStyle.Dash
        _InvisiblePen.DashOffset = 2

        _VisiblePen = New Pen(Color.Gray)
        _VisiblePen.DashStyle = DashStyle.Solid

        _blnReadOnly = False
        _blnMiseAjour_En_Cours = False
        _toolTip = New ToolTip
    End Sub
    '----------------------------------------------------------------------------------------
    Public ReadOnly Property Num_Marqueur() As Short
        Get
            Num_Marqueur = _RowConfig.NUM_MARQUEUR
        End Get
    End Property
    '----------------------------------------------------------------------------------------
    Public Property Position_Link() As Integer
        Get
            Position_Link = lnk_Marqueur.Left
        End Get
        Set(ByVal Value As Integer)
            lnk_Marqueur.Left = Value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Property Position_Note() As Integer
        Get
            Position_Note = pic_Note.Left
        End Get
        Set(ByVal Value As Integer)
            pic_Note.Left = Value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Property Position_Information() As Integer
        Get
            Position_Information = lbl_Information.Left
        End Get
        Set(ByVal Value As Integer)
            lbl_Information.Left = Value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Property Actif() As Boolean
        Get
            Actif = chk_Actif.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' The flag keeps the CheckedChanged handler from raising an event for this code-driven
            ' change, and Invalidate repaints the swatch for the new active state.
            _blnMiseAjour_En_Cours = True
            chk_Actif.Checked = Value
            Me.Invalidate()
            _blnMiseAjour_En_Cours = False
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Property Etat() As Short
        Get
            Etat = _shtEtat
        End Get
        Set(ByVal Value As Short)
            ' No repaint is requested here, so the swatch shows the new state only at its next
            ' paint.
            _shtEtat = Value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Property [ReadOnly]() As Boolean
        Get
            [ReadOnly] = _blnReadOnly
        End Get
        Set(ByVal Value As Boolean)
            _blnReadOnly = Value
            ' Only the checkbox is made read-only; the link, note icon and swatch still raise
            ' ClickMarqueur.
            chk_Actif.ReadOnly = Value
        End Set
    End Property

    ' DesactiveMarqueur
    '****************************************************************************************
    Public Event DesactiveMarqueur As DesactiveMarqueurEventHandler
    ''' <summary>
    ''' Both events pass an EventClickMarqueurTache built from the marker number of this control.
    ''' </summary>
    Public Delegate Sub DesactiveMarqueurEventHandler(ByVal sender As Object, ByVal e As EventClickMarqueurTache)

    ' ClickMarqueur
    '****************************************************************************************
    Public Event ClickMarqueur As ClickMarqueurEventHandler
    Public Delegate Sub ClickMarqueurEventHandler(ByVal sender As Object, ByVal e As EventClickMarqueurTache)

    ' Actualiser
    '****************************************************************************************
    Public Sub Actualiser(ByVal p_EtatMarqueur As claEtatMarqueur)
        Dim strText As String


        _blnMiseAjour_En_Cours = True
        ' Finally clears the flag even if a step throws, so later user actions still raise events.
        Try

        chk_Actif.Checked = p_EtatMarqueur.Actif
        _shtEtat = p_EtatMarqueur.Num_Etat

        lbl_Marqueur.Text = _RowConfig.LABEL_MARQUEUR

        ' Only an active marker whose type ranks above Simple shows the state link and the
        ' information label; a Simple marker never shows them, even when active.
        If (_RowConfig.TYPE_MARQUEUR > eTypeMarqueur.Simple) AndAlso p_EtatMarqueur.Actif Then
            lnk_Marqueur.Visible = True
            lbl_Information.Visible = True
            lnk_Marqueur.Text = _RowConfig.LABEL_ETAT(CInt(_shtEtat))
            lbl_Information.Text = p_EtatMarqueur.InfosReception
            ' Alert wins over late: when both are set, the label gets the alert background with
            ' black text.
            If p_EtatMarqueur.EnAlerte Then
                lbl_Information.BackColor = Color.FromArgb(_RowConfig.COULEUR_ALERTE)
                lbl_Information.ForeColor = Drawing.Color.Black
            ElseIf p_EtatMarqueur.EnRetard Then
                lbl_Information.BackColor = Me.BackColor
                lbl_Information.ForeColor = Color.Red
            Else
                lbl_Information.BackColor = Me.BackColor
                lbl_Information.ForeColor = Drawing.Color.Black
            End If

        Else
            lnk_Marqueur.Visible = False
            lbl_Information.Visible = False
        End If


        ' The note is stored as RTF, so its plain text decides whether the icon shows and fills
        ' the tooltip.
        strText = ConvertRtfToText(p_EtatMarqueur.Note)

        ' A note made only of whitespace hides the icon.
        pic_Note.Visible = (strText.Trim.Length > 0)
        If pic_Note.Visible Then
            _toolTip.SetToolTip(pic_Note, strText)
        End If

        f_Controle_Agencer()
        Finally
            _blnMiseAjour_En_Cours = False
        End Try
        ' Invalidate runs after the flag is cleared, so the swatch is repainted with the new
        ' active flag and state.
        Me.Invalidate()
    End Sub
    '----------------------------------------------------------------------------------------

    Public Shared Function ConvertRtfToText(ByVal input As String) As String
        Dim result As String = String.Empty
        ' The RichTextBox parses the RTF and returns its plain text; if the input is not valid
        ' RTF, the Rtf setter throws and the exception reaches the caller.
        Using rtb As New RichTextBox
            rtb.Rtf = input
            result = rtb.Text
        End Using
        Return result
    End Function
    '----------------------------------------------------------------------------------------
    Private Sub f_Controle_Agencer()
        ' Integer division centres each control vertically; for example, a height of 24 and a
        ' picture 16 high give Top 4. The label sits one pixel lower.
        pic_Marqueur.Top = (Me.Height - pic_Marqueur.Height) \ 2
        pic_Note.Top = (Me.Height - pic_Note.Height) \ 2
        lbl_Marqueur.Top = (Me.Height - lbl_Marqueur.Height) \ 2 + 1

        ' The link, information label and checkbox share the label's top so the row's text lines
        ' up.
        lnk_Marqueur.Top = lbl_Marqueur.Top
        lbl_Information.Top = lbl_Marqueur.Top
        chk_Actif.Top = lbl_Marqueur.Top

        ' Refresh repaints at once rather than waiting for the next paint message.
        Me.Refresh()
    End Sub
    '----------------------------------------------------------------------------------------
    ' Évènements
    '----------------------------------------------------------------------------------------
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_Marqueur.LinkClicked

        If _blnMiseAjour_En_Cours Then Return
        RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(_RowConfig.NUM_MARQUEUR))

    End Sub
    '----------------------------------------------------------------------------------------
    Private Sub chk_Actif_checkedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Actif.CheckedChanged
        If _blnMiseAjour_En_Cours Then Return


        ' Checking the box raises the same ClickMarqueur as a click; only unchecking has its own
        ' event.
        If chk_Actif.Checked Then
            RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(_RowConfig.NUM_MARQUEUR))
        Else
            RaiseEvent DesactiveMarqueur(Me, New EventClickMarqueurTache(_RowConfig.NUM_MARQUEUR))
        End If
    End Sub


    Private Sub pic_Note_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Note.Click

        ' A click on the hidden note icon is ignored.
        If _blnMiseAjour_En_Cours OrElse (Not pic_Note.Visible) Then Return

        RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(_RowConfig.NUM_MARQUEUR))

    End Sub

    Private Sub pic_Marqueur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Marqueur.Click
        If _blnMiseAjour_En_Cours Then Return


        ' The host form must be a frmDetailTache, or the cast throws; validating it first commits
        ' pending edits in the focused control before ClickMarqueur is raised.
        If (Me.ParentForm.ActiveControl IsNot Nothing) Then
            CType(Me.ParentForm, DirectPlanning.WinLayer.frmDetailTache).ValidateChildren()
        End If

        RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(_RowConfig.NUM_MARQUEUR))


    End Sub

    ''' <summary>
    ''' Three cases: inactive with a visible inactive look, inactive without it (a dashed frame over
    ''' the background), and active (filled with the simple or per-state colour and pattern).
    ''' </summary>
    Private Sub pic_Marqueur_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Marqueur.Paint
        Dim r As Rectangle
        Dim br As Brush

        Dim objCouleur As CalreVo.Kernel.claCouleur

        'si ce n'est pas actif, on affiche seulement le cadre en pointillés
        If Not chk_Actif.Checked Then

            If _RowConfig.FLAG_INACTIF_VISIBLE Then
                br = New SolidBrush(Color.FromArgb(_RowConfig.COULEUR_INACTIF))
                e.Graphics.FillRectangle(br, pic_Marqueur.ClientRectangle)
                r = pic_Marqueur.ClientRectangle()
                ' The frame is shrunk by one pixel because DrawRectangle covers width plus one
                ' pixels; a 16 by 16 client area gives a 15 by 15 rectangle that ends on the last
                ' pixel.
                r.Width -= 1
                r.Height -= 1
                e.Graphics.DrawRectangle(_VisiblePen, r)

                'libération des ressources
                br.Dispose()
                br = Nothing
            Else

                r = pic_Marqueur.ClientRectangle()
                r.Width -= 1
                r.Height -= 1

                ' A transparent brush would leave the area unchanged, so the parent's background
                ' colour is used instead.
                If Me.BackColor = Color.Transparent Then
                    Using brFond As New SolidBrush(Me.Parent.BackColor)
                        e.Graphics.FillRectangle(brFond, r)
                    End Using
                Else
                    Using brFond As New SolidBrush(Me.BackColor)
                        e.Graphics.FillRectangle(brFond, r)
                    End Using
                End If

                e.Graphics.DrawRectangle(_InvisiblePen, r)

            End If


        Else


            ' A Simple marker has a single colour and pattern; the other types take theirs from
            ' the current state number.
            If _RowConfig.TYPE_MARQUEUR = eTypeMarqueur.Simple Then
                objCouleur = New CalreVo.Kernel.claCouleur(_RowConfig.COULEUR_SIMPLE)
                br = objCouleur.GetBrush(_RowConfig.MOTIF_SIMPLE)
            Else
                objCouleur = New CalreVo.Kernel.claCouleur(_RowConfig.COULEUR_ETAT(_shtEtat))
                br = objCouleur.GetBrush(_RowConfig.MOTIF_ETAT(_shtEtat))
            End If


            e.Graphics.FillRectangle(br, pic_Marqueur.ClientRectangle)
            r = pic_Marqueur.ClientRectangle()
            r.Width -= 1
            r.Height -= 1
            e.Graphics.DrawRectangle(_VisiblePen, r)

            'libération des ressources
            objCouleur = Nothing
            br.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Releases the two pens and the tooltip created in the constructor.
    ''' </summary>
    Private Sub ctlDetailTacheMarqueur_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        _InvisiblePen.Dispose()
        _VisiblePen.Dispose()
        _toolTip.Dispose()
    End Sub


End Class
