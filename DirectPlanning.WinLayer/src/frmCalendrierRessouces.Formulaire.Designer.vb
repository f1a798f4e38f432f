Partial Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsb_Coller As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Copier As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Imprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Apercu As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents pan_Annee As System.Windows.Forms.Panel
    Friend WithEvents btn_Annee_Suiv As System.Windows.Forms.Button
    Friend WithEvents lbl_Annee As System.Windows.Forms.Label
    Friend WithEvents txt_Annee As System.Windows.Forms.TextBox
    Friend WithEvents btn_Annee_Prec As System.Windows.Forms.Button
    Friend WithEvents lbl_Legende As System.Windows.Forms.Label
    Friend WithEvents pan_Selection_Multiple As System.Windows.Forms.Panel
    Friend WithEvents lbl_Selection_Multiple As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_7 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour_1 As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents txt_Alerte As CalreVo.Controls.VSTextBox
    Friend WithEvents tss_Separateur2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tss_Separateur1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ts_Actions_Export As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents pic_Efface_Semaine_Annuelle As System.Windows.Forms.PictureBox
    Friend WithEvents tsb_Jour_Feries As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Legende As System.Windows.Forms.ToolStripButton

    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)
        InitializeComponent()
        _oBag = p_oBag
        _oPlanning = p_oPlanning
        _oCtrlCalendriers = New claControleurCalendriers(_oBag, _oPlanning)
        _OptionsCopieCourante.Defaut()
        Formulaire_Initialiser()
        Formulaire_Localiser()
        _WinPrint = New claWinPrint(_oBag, PrintDocument1)
    End Sub

    Public Overloads Sub Dispose()
        If _frmSelectionMachine IsNot Nothing Then _frmSelectionMachine.Dispose()
        If _frmSelectionSemaine IsNot Nothing Then _frmSelectionSemaine.Dispose()
        _oBag = Nothing
        _oPlanning = Nothing
        _oCtrlCalendriers.Dispose()
        _oCtrlCalendriers = Nothing
        gri_Calendrier.Dispose()
        MyBase.Dispose()
    End Sub

    Public Property Calendrier_Echelle() As Boolean
        Get
            Return _blnEchelleDeTemps
        End Get
        Set(ByVal value As Boolean)
            _blnEchelleDeTemps = value
        End Set
    End Property

    Public ReadOnly Property Actualise_Planning() As Object
        Get
            Return _blnActualisePlanning
        End Get
    End Property

    Private Sub Formulaire_Initialiser()
        _oAnneeCourante = Now.Year
        _blnAfficheDetail = False
        _blnEchelleDeTemps = False
        tsm_Principal.BackColor = System.Drawing.Color.FromArgb(214, 228, 244)
        pan_Detail_Semaines.BackColor = System.Drawing.Color.FromArgb(214, 228, 244)
        If _oIconeCalendrier Is Nothing Then _oIconeCalendrier = f_Creer_Icone(My.Resources.Images.cal_calendrier16)
        Icon = _oIconeCalendrier
    End Sub

    Private Sub Formulaire_Localiser()
        If _oPlanning.Type_Planning = eTypePlanning.Machine Then
            tsb_Selection_Machine.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3045", "Sélection machine")
        Else
            tsb_Selection_Machine.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3240", "Sélection des ressources '%1'", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressource, eCleSysRegistre_Ressource.Libelle)))
        End If
        tsb_Selection_Periode.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3046", "Sélection période")
        tsb_Jours_Type.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2631", "Jours types")
        tsb_Semaines_Type.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2632", "Semaines types")
        tsb_Jour_Feries.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3200", "Jours fériés")
        txt_Semaine_Annuelle.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1512", "Semaine type annuelle :")
        txt_Semaine_Hebdo.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3047", "Semaine type hebdomadaire :")
        tsb_Jours_Type.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1527", "Liste des jours types")
        tsb_Semaines_Type.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1528", "Liste des semaines types")
        tsb_Apercu.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0683", "Aperçu avant impression")
        tsb_Coller.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3048", "Coller les éléments copiés")
        tsb_Copier.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3049", "Copier la sélection courante")
        tsb_Effacer.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3050", "Effacer la sélection courante")
        tsb_Imprimer.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3052", "Imprimer la grille de données")
        tsb_Selection_Machine.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3053", "Sélection des machines affichées")
        tsb_Selection_Periode.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3054", "Sélection des semaines visibles")
        tsb_Legende.ToolTipText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3206", "Légende de la grille")
        txt_Jour_1.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0635", "Lundi")
        txt_Jour_2.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0636", "Mardi")
        txt_Jour_3.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0637", "Mercredi")
        txt_Jour_4.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0638", "Jeudi")
        txt_Jour_5.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0639", "Vendredi")
        txt_Jour_6.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0640", "Samedi")
        txt_Jour_7.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0641", "Dimanche")
        lbl_Annee.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1473", "Année :")
        lbl_Legende.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3055", "Légende des jours types :")
        lbl_Legende_Herite.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3056", "Hérité")
        lbl_Legende_Impose.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3057", "Imposé")
        lbl_Legende_Exception.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3058", "Horaire exceptionnel")
        lbl_Selection_Multiple.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3059", "Le détail de la semaine n'est pas disponible pour cette sélection multiple.")
        txt_Alerte.BoxText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3060", "Attention, jours imposés")
        btn_Fermer.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0684", "Fermer")
        Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3061", "Vue générale des calendriers")
    End Sub

    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_dteVisu As Date = Nothing) As Boolean
        Select Case p_Mode
            Case eModeSaisie.Consultation
                _oCtrlCalendriers.Lecture_Seule = True
            Case eModeSaisie.Modification
                _oCtrlCalendriers.Lecture_Seule = False
            Case Else
                _oCtrlCalendriers.Lecture_Seule = True
        End Select
        gri_Calendrier.ShowEditingIcon = False
        _oCtrlCalendriers.EchelleDeTemps = _blnEchelleDeTemps
        Formulaire_Configurer_Export()
        If _oCtrlCalendriers.Lecture_Seule Then
            tsb_Coller.Visible = False
            tsb_Copier.Visible = False
            tsb_Effacer.Visible = False
            tss_Separateur1.Visible = False
            tsb_Jour_Feries.Visible = False
        End If
        _oCtrlCalendriers.Initialiser()
        f_Afficher_Detail(False)
        If p_dteVisu = Date.MinValue Then p_dteVisu = Now
        txt_Annee.Text = CStr(p_dteVisu.Year)
        gri_Calendrier.Focus()
        f_Visualiser_Annee(p_dteVisu.Year)
        _intRowToDay = f_getLigneDate(CalreVo.Kernel.DateTimeTools.GetFirstDayOfWeek(Now))
        f_Rafraichir_Detail()
        If _oIconeListe Is Nothing Then _oIconeListe = f_Creer_Icone(My.Resources.Images.calendrier_liste16)
        Icon = _oIconeListe
        Return True
    End Function

    Private Sub frmCalendrierRessouces_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If _frmSelectionMachine IsNot Nothing Then
            _frmSelectionMachine.Dispose()
            _frmSelectionMachine = Nothing
        End If
        If _frmSelectionSemaine IsNot Nothing Then
            _frmSelectionSemaine.Dispose()
            _frmSelectionSemaine = Nothing
        End If
    End Sub

    Private Sub frmCalendrierRessouces_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            e.Handled = True
            If Not _oCtrlCalendriers.Lecture_Seule Then f_Efface_Contenu()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub frmCalendrierRessouces_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    Private Sub frmCalendrierRessouces_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pan_Annee.Left = CInt((Me.Width - pan_Annee.Width) / 2)
    End Sub

    Private Sub Formulaire_Suspendre(ByVal p_Suspendu As Boolean)
        If p_Suspendu Then
            pan_Annee.Enabled = False
            pan_Detail_Semaines.Enabled = False
            gri_Calendrier.SuspendLayout()
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Else
            pan_Annee.Enabled = True
            pan_Detail_Semaines.Enabled = True
            gri_Calendrier.ResumeLayout(True)
            Me.BringToFront()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        _blnSuspendu = p_Suspendu
    End Sub

    Private Function f_getTopCellCurrentSelection() As CalreVo.Controls.sDataGridViewCellCoordinate
        Dim oCoordonnee As CalreVo.Controls.sDataGridViewCellCoordinate
        Dim intColonne As Integer = Integer.MaxValue
        Dim intLigne As Integer = Integer.MaxValue
        Dim oCellule As CalreVo.Controls.VsDataGridViewCell
        If gri_Calendrier.SelectedCells.Count > 0 Then
            For Each oCellule In gri_Calendrier.SelectedCells
                If oCellule.ColumnIndex < intColonne Then intColonne = oCellule.ColumnIndex
                If oCellule.RowIndex < intLigne Then intLigne = oCellule.RowIndex
            Next
            oCoordonnee.Column = intColonne
            oCoordonnee.Row = intLigne
        Else
            oCoordonnee.Column = -1
            oCoordonnee.Row = -1
        End If
        Return oCoordonnee
    End Function

    Private Sub f_Actualiser_Liste()
        If _frmSelectionMachine IsNot Nothing Then
            If _frmSelectionMachine.FiltreActif Then
                _oCtrlCalendriers.SetfiltreMachines(_frmSelectionMachine.Selection)
            Else
                _oCtrlCalendriers.SetfiltreMachines(Nothing)
            End If
        Else
            _oCtrlCalendriers.SetfiltreMachines(Nothing)
        End If
        If _frmSelectionSemaine IsNot Nothing Then
            If _frmSelectionSemaine.FiltreActif Then
                _oCtrlCalendriers.SetfiltreDate(_frmSelectionSemaine.DateDebut, _frmSelectionSemaine.DateFin, _frmSelectionSemaine.Semaines_Differentes)
            Else
                _oCtrlCalendriers.SetfiltreDate(Nothing, Nothing, False)
            End If
        Else
            _oCtrlCalendriers.SetfiltreDate(Nothing, Nothing, False)
        End If
        f_Visualiser_Annee(Integer.Parse(txt_Annee.Text))
    End Sub

    ' Each window icon is made once and shared by every instance, so opening the form again
    ' creates no new icon handle.
    Private Shared _oIconeCalendrier As System.Drawing.Icon
    Private Shared _oIconeListe As System.Drawing.Icon

    Private Shared Function f_Creer_Icone(ByVal p_oBitmap As System.Drawing.Bitmap) As System.Drawing.Icon
        Using p_oBitmap
            Return System.Drawing.Icon.FromHandle(p_oBitmap.GetHicon())
        End Using
    End Function
End Class
