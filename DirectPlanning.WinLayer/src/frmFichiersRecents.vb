' Shows a borderless dialog that lists recent planning databases and recent document files, lets
' the user pick one, and returns it through Fichier. After construction, the caller must call
' Formulaire_Configurer, which sets the localized texts and then builds one ctlElementRecent per
' entry. Each element is tagged with its claFileInfo and wired to Ouvrir, Selection and
' Change_Actif. Selection tracks the element the Open button acts on, while Change_Actif and the
' hover handlers track the element and panel the context-menu actions act on. f_Ouvrir_Element
' resolves the tagged claFileInfo, sets DialogResult to OK and hides the form so the caller can
' read Fichier.
Imports VSOrdo3.claMicDot
Imports VSOrdo3.claTxtObsolete
Imports System.Drawing.Drawing2D
Partial Public Class frmFichiersRecents
    ''' <summary>
    ''' Shared settings bag; its UserGlobalSettings supplies both lists and receives every removal
    ''' and clear.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Element that f_Ouvrir_Element opens; set by Selection, by Ouvrir, or promoted from _ctlActif
    ''' by f_Action_Ouvrir.
    ''' </summary>
    Private _ctlSelection As ctlElementRecent
    ''' <summary>
    ''' Element targeted by the context-menu actions Ouvrir and Supprimer; set by Change_Actif.
    ''' </summary>
    Private _ctlActif As ctlElementRecent
    ''' <summary>
    ''' Result exposed by Fichier; it stays Nothing until an element has been resolved from a
    ''' control's Tag.
    ''' </summary>
    Private _claFile As claFileInfo = Nothing
    ''' <summary>
    ''' Cursor offset inside the title label that the drag in lbl_Titre_Etape_MouseMove subtracts.
    ''' </summary>
    Private _lastPoint As Point
    ''' <summary>
    ''' Together with _basesRecentes, this tells f_Action_Effacer which list to clear; at most one
    ''' of the two is True.
    ''' </summary>
    Private _docRecents As Boolean = False
    Private _basesRecentes As Boolean = False

    ''' <summary>
    ''' The bag is kept for the form's lifetime, and dragging the title label moves the form.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _oBag = p_oBag

        AddHandler lbl_Titre_frm.MouseDown, AddressOf lbl_Titre_Etape_MouseDown
    End Sub

    Public ReadOnly Property Fichier() As claFileInfo
        Get
            Return _claFile
        End Get
    End Property

    ''' <summary>
    ''' Clips the form to a path of straight edges with two 120-pixel-diameter corner arcs, then
    ''' draws a 2-pixel black outline on the background image.
    ''' </summary>
    Private Sub frmFichiersRecents_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SuspendLayout()
        Dim theme As Graphics
        'Style Office : création forme du formulaire
        'dimension du tour
        Dim gpPath As New GraphicsPath
        gpPath.AddLine(0, 0, Me.Width, 0)     'Trait supérieur
        gpPath.AddArc(New Rectangle(Me.Width - 120, 0, 120, 120), -90, 90)     'Angle supérieur droit
        gpPath.AddLine(Me.Width, 0, Me.Width, Me.Height)   'Trait droit
        gpPath.AddLine((Me.Width - 120), Me.Height, 120, Me.Height) 'Trait inférieur
        gpPath.AddArc(New Rectangle(0, Me.Height - 120, 120, 120), 90, 90)
        gpPath.AddLine(0, 0, Me.Height, 0)   'Trait gauche

        'dessin de la forme avec effet
        theme = Graphics.FromImage(BackgroundImage)
        Using penTour As New Pen(Brushes.Black, 2)
            theme.DrawPath(penTour, gpPath)
        End Using
        theme.DrawImage(Me.BackgroundImage, New Point(0, 0))
        theme.Dispose()
        Me.Region = New Region(gpPath)

        ' Double buffering limits flicker from the Refresh calls made on every Move and Activated.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        gpPath.Dispose()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Must run before showing the form, because the lists are only filled here; it always returns
    ''' True.
    ''' </summary>
    Public Function Formulaire_Configurer() As Boolean
        Formulaire_Localiser()
        Formulaire_Charger()
        Return True
    End Function

    Private Sub Formulaire_Localiser()

        ' Each GetText call takes the resource id, a key and the French text used as the fallback.
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2063", "Liste des éléments récents")
        Me.lbl_Titre_frm.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2063", "Liste des éléments récents")
        Me.btn_Ouvrir.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2064", "Ouvrir")
        Me.btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        Me.lbl_BasesRecentes.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2065", "Bases de données planning récentes")
        Me.lbl_DocumentsRecents.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2066", "Documents récents (.DPL2 ou .MDPL2)")
        Me.tsm_Effacer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2067", "Effacer toutes les entrées dans la liste")
        Me.tsm_Ouvrir.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2064", "Ouvrir")
        Me.tsm_Supprimer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2068", "Supprimer de la liste")


    End Sub

    ''' <summary>
    ''' Database entries come only from BasesRecentes items that are not files, and documents come
    ''' only from DocsRecents items that are files, so each panel shows one kind.
    ''' </summary>
    Private Sub Formulaire_Charger()
        Dim claFile As claFileInfo
        For Each claFile In _oBag.UserGlobalSettings.BasesRecentes
            'impossible de récupérer les fichers car on est loin du serveur
            If Not claFile.Est_Fichier Then
                Dim ctl As New ctlElementRecent
                ' Elements are kept 25 pixels narrower than their panel, and ResizeEnd reapplies
                ' the same margin.
                ctl.Width = flp_Bases_Recentes.Width - 25
                ctl.Image = My.Resources.Images.DirectPlanning32
                AddHandler ctl.Ouvrir, AddressOf Ouvrir
                AddHandler ctl.Selection, AddressOf Selection
                AddHandler ctl.Change_Actif, AddressOf Change_Actif
                flp_Bases_Recentes.Controls.Add(ctl)
                ' A flow break after each element stacks the elements one per row.
                flp_Bases_Recentes.SetFlowBreak(ctl, True)
                ctl.Text_Ligne1 = claFile.Nom_Courant
                ' For a host such as SRV\SQLEXPRESS, only SRV is shown after the localized "sur".
                If Split(claFile.HostName, "\").Length > 1 Then
                    ctl.Text_Ligne2 = claFile.DataBaseName & " " & _oBag.Local.GetText(My.Resources.ID_RES, "_#2069", "sur") & "   " & Split(claFile.HostName, "\")(0)
                Else
                    ctl.Text_Ligne2 = claFile.DataBaseName & " " & _oBag.Local.GetText(My.Resources.ID_RES, "_#2069", "sur") & "   " & claFile.HostName
                End If
                ' The Tag holds the claFileInfo that the open and remove actions read back.
                ctl.Tag = claFile
            End If
        Next claFile

        For Each claFile In _oBag.UserGlobalSettings.DocsRecents
            If claFile.Est_Fichier Then
                Dim ctl As New ctlElementRecent
                ctl.Width = flp_Documents_Recents.Width - 25
                ctl.Image = My.Resources.Images.DirectPlanning_DPL2_32
                AddHandler ctl.Ouvrir, AddressOf Ouvrir
                AddHandler ctl.Selection, AddressOf Selection
                AddHandler ctl.Change_Actif, AddressOf Change_Actif
                flp_Documents_Recents.Controls.Add(ctl)
                flp_Documents_Recents.SetFlowBreak(ctl, True)
                ctl.Text_Ligne1 = System.IO.Path.GetFileName(claFile.FilePath)
                ctl.Text_Ligne2 = System.IO.Path.GetDirectoryName(claFile.FilePath)
                ctl.Tag = claFile
            End If
        Next claFile

    End Sub

    ''' <summary>
    ''' Escape behaves exactly like the Fermer button.
    ''' </summary>
    Private Sub frmFichiersRecents_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            btn_Annuler_Click(Me, System.EventArgs.Empty)
        End If
    End Sub

    Private Sub frmFichiersRecents_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Me.SuspendLayout()
        ' The splitter is re-centred, and the double result is rounded on assignment: a width of
        ' 801 gives 400.5, which becomes 400.
        Me.spl_Principal.SplitterDistance = Me.Width / 2
        Dim ctl As ctlElementRecent
        For Each ctl In flp_Bases_Recentes.Controls
            ctl.Width = flp_Bases_Recentes.Width - 25
            ctl.Refresh()

        Next ctl
        For Each ctl In flp_Documents_Recents.Controls
            ctl.Width = flp_Documents_Recents.Width - 25
            ctl.Refresh()
        Next ctl
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Any user close not already marked OK is reported as Cancel, so the caller only sees OK after
    ''' a successful open.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Mono signale aussi la fermeture par DialogResult (Ouvrir) comme UserClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Opens the element that raised the event directly, without needing a prior selection.
    ''' </summary>
    Private Sub Ouvrir(ByRef sender As System.Object, ByVal e As System.EventArgs)
        _ctlSelection = sender
        f_Ouvrir_Element()
    End Sub

    ''' <summary>
    ''' Keeps a single selection across both panels, enables the Open button and moves the focus to
    ''' it.
    ''' </summary>
    Private Sub Selection(ByRef sender As System.Object, ByVal e As System.EventArgs)
        Dim ctlS As ctlElementRecent = sender
        _ctlSelection = ctlS

        btn_Ouvrir.Enabled = True
        btn_Ouvrir.Select()
        Dim ctl As ctlElementRecent
        For Each ctl In flp_Bases_Recentes.Controls
            If ctl IsNot ctlS Then
                ctl.Selectionner = False
            End If
        Next ctl
        Dim ctld As ctlElementRecent
        For Each ctld In flp_Documents_Recents.Controls
            If ctld IsNot ctlS Then
                ctld.Selectionner = False
            End If
        Next ctld
    End Sub
    ''' <summary>
    ''' Keeps a single active element across both panels, then records which panel holds it so
    ''' Effacer clears that list.
    ''' </summary>
    Private Sub Change_Actif(ByRef sender As System.Object, ByVal e As System.EventArgs)
        Dim ctlS As ctlElementRecent = sender
        _ctlActif = ctlS
        Dim ctl As ctlElementRecent
        For Each ctl In flp_Bases_Recentes.Controls
            If ctl IsNot ctlS Then
                ctl.Actif = False
            End If
        Next ctl
        Dim ctld As ctlElementRecent
        For Each ctld In flp_Documents_Recents.Controls
            If ctld IsNot ctlS Then
                ctld.Actif = False
            End If
        Next ctld
        If flp_Bases_Recentes.Controls.Contains(_ctlActif) Then
            _docRecents = False
            _basesRecentes = True
        ElseIf flp_Documents_Recents.Controls.Contains(_ctlActif) Then
            _docRecents = True
            _basesRecentes = False
        End If
    End Sub

    ''' <summary>
    ''' Resolves _claFile from the selected element's Tag; if nothing is selected, the previously
    ''' resolved value is used.
    ''' </summary>
    Private Sub f_Ouvrir_Element()
        If Me._ctlSelection IsNot Nothing AndAlso (Not Me._ctlSelection.Tag Is Nothing And Me._ctlSelection.Tag.GetType Is GetType(claFileInfo)) Then
            _claFile = CType(Me._ctlSelection.Tag, claFileInfo)
        End If
        If _claFile Is Nothing Then Exit Sub
        'Dans ce cas précis on force la conversion, les fichers ont déjà été contrôlés 
        If System.IO.Path.GetExtension(_claFile.FilePath) = ".dpl" Then
            _claFile.IsConverted = True
        End If
        ' Only file entries are checked on disk; database entries skip this check and open at
        ' once.
        If _claFile.Est_Fichier AndAlso Not System.IO.File.Exists(_claFile.FilePath) Then
            MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#2070", "Ce document n'existe plus, il ne peut être ouvert."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The missing document is dropped from the settings and the panel, and the form stays
            ' open without saving the settings.
            _oBag.UserGlobalSettings.RemoveDocRecent(_claFile)
            Me.flp_Documents_Recents.Controls.Remove(Me._ctlSelection)
            Exit Sub
        End If
        ' The form is hidden rather than closed, so the caller can still read DialogResult and
        ' Fichier.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Does nothing unless an element is active; otherwise it marks that element selected and opens
    ''' it.
    ''' </summary>
    Private Sub f_Action_Ouvrir()
        If Not IsNothing(_ctlActif) Then
            _ctlSelection = _ctlActif
            _ctlSelection.Selectionner = True
            f_Ouvrir_Element()
        End If


    End Sub
    ''' <summary>
    ''' Clears only the list whose panel was last hovered or holds the active element, then saves
    ''' the settings; if neither flag is set, nothing happens.
    ''' </summary>
    Private Sub f_Action_Effacer()
        If Me._basesRecentes Then
            Me._oBag.UserGlobalSettings.RemoveAllDatabasesRecents()
            Me._oBag.UserGlobalSettings.BasesRecentes.Clear()
            Me._oBag.UserGlobalSettings.Save()
            Me.flp_Bases_Recentes.Controls.Clear()
        ElseIf Me._docRecents Then
            Me._oBag.UserGlobalSettings.RemoveAllDocsRecents()
            Me._oBag.UserGlobalSettings.DocsRecents.Clear()
            Me._oBag.UserGlobalSettings.Save()
            Me.flp_Documents_Recents.Controls.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Removes the active element's entry from the settings, saves them, then takes the control out
    ''' of whichever panel contains it.
    ''' </summary>
    Private Sub f_Action_Supprimer()
        If Me._ctlActif IsNot Nothing AndAlso (Not Me._ctlActif.Tag Is Nothing And Me._ctlActif.Tag.GetType Is GetType(claFileInfo)) Then
            _claFile = CType(Me._ctlActif.Tag, claFileInfo)
        End If

        If _claFile Is Nothing Then Exit Sub
        _oBag.UserGlobalSettings.RemoveDocRecent(_claFile)
        _oBag.UserGlobalSettings.Save()
        ' Contains searches all descendants of the panel, not only its direct children.
        If flp_Bases_Recentes.Contains(_ctlActif) Then
            flp_Bases_Recentes.Controls.Remove(_ctlActif)
        ElseIf flp_Documents_Recents.Contains(_ctlActif) Then
            flp_Documents_Recents.Controls.Remove(_ctlActif)
        End If
    End Sub

    ''' <summary>
    ''' Hovering a panel makes it the target of Effacer, deactivates every element in both panels
    ''' and gives the panel focus.
    ''' </summary>
    Private Sub flp_Bases_Recentes_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles flp_Bases_Recentes.MouseHover
        Dim ctl As ctlElementRecent
        Dim ctlD As ctlElementRecent
        Me._docRecents = False
        Me._basesRecentes = True
        For Each ctl In flp_Bases_Recentes.Controls
            ctl.Actif = False
        Next ctl
        For Each ctlD In flp_Documents_Recents.Controls
            ctlD.Actif = False
        Next ctlD
        flp_Bases_Recentes.Focus()
    End Sub
    Private Sub flp_Documents_Recents_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles flp_Documents_Recents.MouseHover
        Dim ctl As ctlElementRecent
        Dim ctlD As ctlElementRecent
        Me._docRecents = True
        Me._basesRecentes = False
        For Each ctl In flp_Bases_Recentes.Controls
            ctl.Actif = False
        Next ctl
        For Each ctlD In flp_Documents_Recents.Controls
            ctlD.Actif = False
        Next ctlD
        flp_Documents_Recents.Focus()
    End Sub

    ''' <summary>
    ''' Hiding the form keeps the instance alive for the caller, as the open path does.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btn_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ouvrir.Click
        f_Ouvrir_Element()
    End Sub
    Private Sub tsm_Effacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Effacer.Click
        f_Action_Effacer()
    End Sub
    Private Sub tsm_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Ouvrir.Click
        f_Action_Ouvrir()
    End Sub

    Private Sub tsm_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsm_Supprimer.Click
        f_Action_Supprimer()
    End Sub

    ''' <summary>
    ''' While the left button is held, the form follows the cursor, offset by _lastPoint. For
    ''' example, with a grab point of (10,5) and the cursor at (15,7), the label-relative point
    ''' (5,2) is converted to screen coordinates.
    ''' </summary>
    Private Sub lbl_Titre_Etape_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_Titre_frm.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.SuspendLayout()
            Me.Location = lbl_Titre_frm.PointToScreen(New Point(e.X - _lastPoint.X, e.Y - _lastPoint.Y))
            Me.ResumeLayout()

        End If
    End Sub

    ''' <summary>
    ''' Repaints on activation and on every move so that the custom outline drawn in Load stays
    ''' visible.
    ''' </summary>
    Private Sub frmFichiersRecents_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
    End Sub

    Private Sub frmFichiersRecents_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Me.Refresh()
    End Sub
End Class
