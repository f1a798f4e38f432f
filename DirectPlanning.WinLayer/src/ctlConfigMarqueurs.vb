' Hosts a configuration page for ten task markers and for the marker width, with a live preview in
' Ctl_SchemaTache, colour swatches and link labels. Controle_Initialiser creates the palette and
' ties each swatch and label to its marker number through its Tag. Controle_Charger reads the
' width from the registry and puts one marker manager per number 1 to 10 into _colRowMarqueurs.
' Clicks open a detail dialog, and Controle_Actualiser then redraws from the managers.
' Controle_Sauvegarder writes the width and stores each marker, while Controle_Annuler reverts the
' loaded ones. Saving, cancelling and refreshing look up keys 1 to 10 directly, so
' Controle_Charger must run first.
Option Explicit On

Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer


Public Class ctlConfigMarqueurs
    Inherits ctlConfigBase

    ''' <summary>
    ''' Created in Controle_Initialiser and handed to the colour picker, so the picker offers the
    ''' same palette each time it opens.
    ''' </summary>
    Private _oPalette As claPaletteDP
    ''' <summary>
    ''' Slot 0 to 9 holds the swatch for marker 1 to 10. Controle_Grouper_Controles fills it, which
    ''' lets the load and refresh loops reach a swatch by index.
    ''' </summary>
    Private _tab_pic_Marqueur(9) As PictureBox
    ''' <summary>
    ''' Same 0-based layout as the swatch array, for the clickable marker names.
    ''' </summary>
    Private _tab_lbl_Label_Marqueur(9) As LinkLabel

    ''' <summary>
    ''' Keyed by marker number 1 to 10. Controle_Charger adds an entry for every number, inactive
    ''' ones included, so save, cancel, refresh and the detail dialog can index by number without a
    ''' missing-key case.
    ''' </summary>
    Private _colRowMarqueurs As New SortedList(Of Integer, claAppgestionConfigMarqueur)

    ''' <summary>
    ''' Stays Nothing until Controle_Charger runs. The width ValueChanged handler uses this to skip
    ''' its check before any planning is loaded.
    ''' </summary>
    Private _oPlanning As claAppPlanning

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ''ATTENTION : utiliser seulement par VS.NET Windows Form Designer
        ''Requise par le Concepteur Windows Form 
        InitializeComponent()

        ''REMARQUE : ne pas utiliser pour d'autres initialisations dans InitializeComponent
    End Sub

    Public Sub New(ByRef p_oBag As claBag)
        MyBase.New(p_oBag)

        ''ATTENTION : utiliser seulement par VS.NET Windows Form Designer
        ''Requise par le Concepteur Windows Form 
        InitializeComponent()

        ''REMARQUE : ne pas utiliser pour d'autres initialisations dans InitializeComponent
    End Sub

#End Region

#Region " Méthodes liées à la gestion du controle "

    ''' <summary>
    ''' The control grouping must run here, before Controle_Charger, because loading writes through
    ''' the swatch and label arrays and reads the Tag numbers.
    ''' </summary>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        _strCode_Localisation = "_#2849"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2849", "Configuration des marqueurs")

        _oPalette = New claPaletteDP()

        Me.Controle_Grouper_Controles()
    End Sub

    ''' <summary>
    ''' Only sets the static captions. Marker names are written by Controle_Charger and
    ''' Controle_Actualiser, because they depend on loaded data.
    ''' </summary>
    Protected Overloads Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()

        Me.lbl_Marqueur_Description.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1246", "Les marqueurs verticaux n'apparaîtront que si le mode d'affichage choisi présente un nombre suffisant de lignes par tâche.")
        Me.lbl_Marqueur_Legende.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1247", "Cliquez sur les marqueurs pour les configurer.")
        Me.lbl_Marqueur_Largeur.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1248", "Largeur des marqueurs") & " :"
        Me.btn_Marqueur_Largeur.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1249", "Par défaut")
        Me.grp_MarqueursH.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1250", "Marqueurs horizontaux")
        Me.grp_MarqueursV.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1251", "Marqueurs verticaux")

    End Sub

    ''' <summary>
    ''' Sets the width track bar, then builds one manager per marker and mirrors its state into the
    ''' preview, the swatch and the label. It returns True in every path shown.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef p_oPlanning As claAppPlanning) As Boolean

        MyBase.Controle_Charger(p_oPlanning)

        _oPlanning = p_oPlanning

        Dim l_oCouleur As claCouleur
        Dim l_Row As dsConfigMarqueur0.CONFIG_MARQUEURRow
        Dim l_Largeur As Short
        Dim i As Short

        'Largeur des marqueurs
        l_Largeur = CShort(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Configuration, eSousChapitreSysRegistre_General.AspectGraphique, eCleSysRegistre_Taches.LargeurMarqueur) \ 15S)
        If l_Largeur < Me.trk_Marqueur_Largeur.Minimum OrElse l_Largeur > Me.trk_Marqueur_Largeur.Maximum Then
            Me.trk_Marqueur_Largeur.Value = 1
        Else
            Me.trk_Marqueur_Largeur.Value = l_Largeur
        End If

        '-------------------------------------------------------------------
        'Marqueurs

        For i = 1 To 10
            Dim l_oMarqueur As New claAppgestionConfigMarqueur(Bag, _oPlanning)
            ' A marker counts as inactive when Charger fails or its label is blank after trimming.
            ' OrElse stops the Enregistrement label from being read when loading failed.
            If l_oMarqueur.Charger(i) = False _
            OrElse l_oMarqueur.Enregistrement.LABEL_MARQUEUR.Trim = String.Empty Then
                Ctl_SchemaTache.MarqueurActif(i - 1) = False
                Ctl_SchemaTache.SetToolTipMarqueur(i - 1, Bag.Local.GetText(My.Resources.ID_RES, "_#1252", "Marqueur inactif"))
                _tab_lbl_Label_Marqueur(i - 1).Text = "<" & Bag.Local.GetText(My.Resources.ID_RES, "_#1252", "Marqueur inactif") & ">"
                ' An inactive marker still gets a fresh CONFIG_MARQUEUR row for its number,
                ' flagged not active, and its manager is still stored under key i.
                l_Row = p_oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.InitNewRow(i)
                l_Row.FLAG_ACTIF = False
                Me._colRowMarqueurs.Add(i, l_oMarqueur)
            Else
                Me._colRowMarqueurs.Add(i, l_oMarqueur)
                Ctl_SchemaTache.MarqueurActif(i - 1) = True
                Ctl_SchemaTache.SetToolTipMarqueur(i - 1, l_oMarqueur.Enregistrement.LABEL_MARQUEUR)
                ' Simple markers preview with their single colour and motif. Every other type
                ' previews with its state-1 colour and motif.
                If l_oMarqueur.Enregistrement.TYPE_MARQUEUR = eType_Marqueur.Simple Then
                    l_oCouleur = New claCouleur(l_oMarqueur.Enregistrement.COULEUR_SIMPLE)
                    Ctl_SchemaTache.MarqueurBrush(i - 1) = l_oCouleur.GetBrush(CType(l_oMarqueur.Enregistrement.MOTIF_SIMPLE, eMotifCouleur))
                Else
                    l_oCouleur = New claCouleur(l_oMarqueur.Enregistrement.COULEUR_ETAT_1)
                    Ctl_SchemaTache.MarqueurBrush(i - 1) = l_oCouleur.GetBrush(CType(l_oMarqueur.Enregistrement.MOTIF_ETAT_1, eMotifCouleur))
                End If
                _tab_lbl_Label_Marqueur(i - 1).Text = l_oMarqueur.Enregistrement.LABEL_MARQUEUR
            End If

            ' Refresh forces pic_Marqueur_Paint to run again, so the swatch picks up the brush
            ' just assigned to the preview.
            Me._tab_pic_Marqueur(i - 1).Refresh()
        Next

        Ctl_SchemaTache.Refresh()

        'Marqueurs
        '-------------------------------------------------------------------

        Return True

    End Function

    ''' <summary>
    ''' Writes the width, then validates and stores markers 1 to 10 in order. The first validation
    ''' or save failure returns False, and markers handled earlier in the loop stay as they were
    ''' written.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef p_oPlanning As claAppPlanning) As Boolean

        MyBase.Controle_Sauvegarder(p_oPlanning)

        Dim l_oMarqueur As claAppgestionConfigMarqueur
        Dim l_Largeur As Short

        'Largeur des marqueurs
        l_Largeur = CShort(Me.trk_Marqueur_Largeur.Value * 15)
        p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Configuration, eSousChapitreSysRegistre_General.AspectGraphique, eCleSysRegistre_Taches.LargeurMarqueur, l_Largeur)

        '-------------------------------------------------------------
        'Marqueurs

        For i As Integer = 1 To 10
            l_oMarqueur = Me._colRowMarqueurs(i)
            If Not l_oMarqueur Is Nothing Then
                ' Valider is called with -1 for every marker. A False result stops the whole save
                ' at this marker.
                If l_oMarqueur.Valider(-1) Then
                    If Not IsNothing(l_oMarqueur.Enregistrement) Then
                        If l_oMarqueur.EstActif Then
                            Dim l_Row As dsModeAffichage0.MODE_AFFICHAGERow
                            Dim l_RowMarqueur As dsTacheMarqueur0.TACHE_MARQUEURRow
                            Dim l_bNouveau As Boolean
                            ' Read before Enregistrer, so the test below uses the state from
                            ' before this save.
                            l_bNouveau = l_oMarqueur.EstNouveau
                            If Not l_oMarqueur.Enregistrer() Then
                                Return False
                            End If
                            ' Select with an empty filter returns every display mode. Each mode
                            ' except ID 1 gets AFFICHE_MARQUEUR for this marker number set to the
                            ' record's FLAG_ACTIF.
                            If l_bNouveau OrElse Not l_oMarqueur.EstActif Then
                                For Each l_Row In Me._oPlanning.dsModeAffichage.MODE_AFFICHAGE.Select(String.Empty)
                                    If l_Row.ID_MODE_AFFICHAGE <> 1 Then
                                        l_Row.AFFICHE_MARQUEUR(l_oMarqueur.Enregistrement.NUM_MARQUEUR) = l_oMarqueur.Enregistrement.FLAG_ACTIF()
                                    End If
                                Next
                            End If
                            If Not l_oMarqueur.EstActif Then
                                ' Deletes every task-to-marker link carrying this number from the
                                ' dataset when the marker is not active after saving.
                                For Each l_RowMarqueur In Me._oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.Select("NUM_MARQUEUR = " & i)
                                    l_RowMarqueur.Delete()
                                Next
                            End If
                        Else
                            ' A marker that has a record but is not active is removed through
                            ' Supprimer rather than saved.
                            l_oMarqueur.Supprimer()
                        End If
                    End If
                Else
                    Return False
                End If
            End If
        Next

        'Marqueurs
        '-------------------------------------------------------------

        Return True

    End Function

    ''' <summary>
    ''' Only managers that are loaded get Annuler and then Decharger. Unloaded ones are left alone,
    ''' and the method returns True in every path shown.
    ''' </summary>
    Public Overrides Function Controle_Annuler() As Boolean

        Dim l_oMarqueur As claAppgestionConfigMarqueur
        '----------------------------------
        'Marqueurs

        For i As Integer = 1 To 10
            l_oMarqueur = Me._colRowMarqueurs(i)
            If Not l_oMarqueur Is Nothing Then
                If l_oMarqueur.EstCharger Then
                    l_oMarqueur.Annuler()
                    l_oMarqueur.Decharger()
                End If
            End If
        Next

        'Marqueurs
        '----------------------------------

        Return True

    End Function

#End Region

#Region " Méthodes liées aux évènements "

    ''' <summary>
    ''' Repeats the display half of Controle_Charger, but works from the managers' in-memory state
    ''' after a dialog edit. A marker counts as inactive when it is missing, unloaded or not active.
    ''' Nothing is read from the registry and no row is created.
    ''' </summary>
    Private Sub Controle_Actualiser()

        Dim l_oMarqueur As claAppgestionConfigMarqueur
        Dim l_oCouleur As claCouleur

        'Marqueur
        For i As Integer = 1 To 10
            l_oMarqueur = Me._colRowMarqueurs(i)
            If l_oMarqueur Is Nothing OrElse Not l_oMarqueur.EstCharger OrElse Not l_oMarqueur.EstActif Then
                Ctl_SchemaTache.MarqueurActif(i - 1) = False
                Ctl_SchemaTache.SetToolTipMarqueur(i - 1, Bag.Local.GetText(My.Resources.ID_RES, "_#1252", "Marqueur inactif"))
                _tab_lbl_Label_Marqueur(i - 1).Text = "<" & Bag.Local.GetText(My.Resources.ID_RES, "_#1252", "Marqueur inactif") & ">"
            Else
                Ctl_SchemaTache.MarqueurActif(i - 1) = True
                Ctl_SchemaTache.SetToolTipMarqueur(i - 1, l_oMarqueur.Enregistrement.LABEL_MARQUEUR)
                If l_oMarqueur.Enregistrement.TYPE_MARQUEUR = eType_Marqueur.Simple Then
                    l_oCouleur = New claCouleur(l_oMarqueur.Enregistrement.COULEUR_SIMPLE)
                    Ctl_SchemaTache.MarqueurBrush(i - 1) = l_oCouleur.GetBrush(CType(l_oMarqueur.Enregistrement.MOTIF_SIMPLE, eMotifCouleur))
                Else
                    l_oCouleur = New claCouleur(l_oMarqueur.Enregistrement.COULEUR_ETAT_1)
                    Ctl_SchemaTache.MarqueurBrush(i - 1) = l_oCouleur.GetBrush(CType(l_oMarqueur.Enregistrement.MOTIF_ETAT_1, eMotifCouleur))
                End If
                _tab_lbl_Label_Marqueur(i - 1).Text = l_oMarqueur.Enregistrement.LABEL_MARQUEUR
            End If

            Me._tab_pic_Marqueur(i - 1).Refresh()
        Next

        Ctl_SchemaTache.Refresh()

    End Sub

    Private Sub CtlSchemaTache1_Click(ByVal sender As Object, ByVal e As ctlSchemaTacheClicEventArgs) Handles Ctl_SchemaTache.Click
        ' Only clicks in the marker zone of the preview react. Its NumMarqueur is passed on
        ' unchanged as the marker number.
        Select Case e.Zone
            Case eSchemaTableZone.Marqueur
                Me.Action_Ouvrir_Detail_Marqueur(e.NumMarqueur)
        End Select
    End Sub

    Private Sub pic_Marqueur_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles pic_Marqueur_10.Paint, pic_Marqueur_9.Paint, pic_Marqueur_8.Paint, pic_Marqueur_7.Paint, pic_Marqueur_6.Paint, _
            pic_Marqueur_5.Paint, pic_Marqueur_4.Paint, pic_Marqueur_3.Paint, pic_Marqueur_2.Paint, pic_Marqueur_1.Paint
        ' The Tag holds the 1-based marker number, while the preview brushes are 0-based. The
        ' swatch tagged 3 therefore paints with MarqueurBrush(2), filling its whole client area.
        Dim l_brush As Brush = Ctl_SchemaTache.MarqueurBrush(CType(CType(sender, PictureBox).Tag, Integer) - 1)
        e.Graphics.FillRectangle(l_brush, CType(sender, PictureBox).ClientRectangle)
        l_brush = Nothing
    End Sub

    Private Sub pic_Marqueur_x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles pic_Marqueur_10.Click, pic_Marqueur_9.Click, pic_Marqueur_8.Click, pic_Marqueur_7.Click, pic_Marqueur_6.Click, _
            pic_Marqueur_5.Click, pic_Marqueur_4.Click, pic_Marqueur_3.Click, pic_Marqueur_2.Click, pic_Marqueur_1.Click
        ' The Tag was set to the marker number 1 to 10 in Controle_Grouper_Controles, so the
        ' detail dialog receives that number directly.
        Me.Action_Ouvrir_Detail_Marqueur(CType(CType(sender, PictureBox).Tag, Integer))
    End Sub

    Private Sub lbl_Label_Marqueur_x_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
    Handles lbl_Label_Marqueur_10.LinkClicked, lbl_Label_Marqueur_9.LinkClicked, lbl_Label_Marqueur_8.LinkClicked, lbl_Label_Marqueur_7.LinkClicked, lbl_Label_Marqueur_6.LinkClicked, _
            lbl_Label_Marqueur_5.LinkClicked, lbl_Label_Marqueur_4.LinkClicked, lbl_Label_Marqueur_3.LinkClicked, lbl_Label_Marqueur_2.LinkClicked, lbl_Label_Marqueur_1.LinkClicked
        ' The labels use the same 1-to-10 Tag numbering as the swatches, so both open the same
        ' marker.
        Me.Action_Ouvrir_Detail_Marqueur(CType(CType(sender, LinkLabel).Tag, Integer))
    End Sub

    Private Sub btn_Largeur_Marqueur_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btn_Marqueur_Largeur.Click
        ' Setting the value raises ValueChanged, so a container refresh is requested when 1
        ' differs from the stored width.
        Me.trk_Marqueur_Largeur.Value = 1
    End Sub

    ''' <summary>
    ''' Fills both arrays at indexes 0 to 9 and sets each control's Tag to its 1-based marker
    ''' number. The handlers subtract 1 from the Tag to get back an array or brush index.
    ''' </summary>
    Private Sub Controle_Grouper_Controles()

        Me._tab_pic_Marqueur(0) = Me.pic_Marqueur_1
        Me._tab_pic_Marqueur(1) = Me.pic_Marqueur_2
        Me._tab_pic_Marqueur(2) = Me.pic_Marqueur_3
        Me._tab_pic_Marqueur(3) = Me.pic_Marqueur_4
        Me._tab_pic_Marqueur(4) = Me.pic_Marqueur_5
        Me._tab_pic_Marqueur(5) = Me.pic_Marqueur_6
        Me._tab_pic_Marqueur(6) = Me.pic_Marqueur_7
        Me._tab_pic_Marqueur(7) = Me.pic_Marqueur_8
        Me._tab_pic_Marqueur(8) = Me.pic_Marqueur_9
        Me._tab_pic_Marqueur(9) = Me.pic_Marqueur_10
        Me.pic_Marqueur_1.Tag = 1
        Me.pic_Marqueur_2.Tag = 2
        Me.pic_Marqueur_3.Tag = 3
        Me.pic_Marqueur_4.Tag = 4
        Me.pic_Marqueur_5.Tag = 5
        Me.pic_Marqueur_6.Tag = 6
        Me.pic_Marqueur_7.Tag = 7
        Me.pic_Marqueur_8.Tag = 8
        Me.pic_Marqueur_9.Tag = 9
        Me.pic_Marqueur_10.Tag = 10

        Me._tab_lbl_Label_Marqueur(0) = Me.lbl_Label_Marqueur_1
        Me._tab_lbl_Label_Marqueur(1) = Me.lbl_Label_Marqueur_2
        Me._tab_lbl_Label_Marqueur(2) = Me.lbl_Label_Marqueur_3
        Me._tab_lbl_Label_Marqueur(3) = Me.lbl_Label_Marqueur_4
        Me._tab_lbl_Label_Marqueur(4) = Me.lbl_Label_Marqueur_5
        Me._tab_lbl_Label_Marqueur(5) = Me.lbl_Label_Marqueur_6
        Me._tab_lbl_Label_Marqueur(6) = Me.lbl_Label_Marqueur_7
        Me._tab_lbl_Label_Marqueur(7) = Me.lbl_Label_Marqueur_8
        Me._tab_lbl_Label_Marqueur(8) = Me.lbl_Label_Marqueur_9
        Me._tab_lbl_Label_Marqueur(9) = Me.lbl_Label_Marqueur_10
        Me.lbl_Label_Marqueur_1.Tag = 1
        Me.lbl_Label_Marqueur_2.Tag = 2
        Me.lbl_Label_Marqueur_3.Tag = 3
        Me.lbl_Label_Marqueur_4.Tag = 4
        Me.lbl_Label_Marqueur_5.Tag = 5
        Me.lbl_Label_Marqueur_6.Tag = 6
        Me.lbl_Label_Marqueur_7.Tag = 7
        Me.lbl_Label_Marqueur_8.Tag = 8
        Me.lbl_Label_Marqueur_9.Tag = 9
        Me.lbl_Label_Marqueur_10.Tag = 10

    End Sub

    ''' <summary>
    ''' A marker not yet loaded is first created through Ajouter, with its number passed as text. If
    ''' that fails, the dialog is disposed without being shown. A number missing from the list opens
    ''' the dialog with no manager. After OK, the page redraws, and the dialog's Force_Actualisation
    ''' is passed on to the container form.
    ''' </summary>
    Private Sub Action_Ouvrir_Detail_Marqueur(ByVal p_NumMarqueur As Integer)

        Dim l_frmConfigMarqueur As New frmConfigMarqueur(Me.Bag, Me._oPlanning)
        If Me._colRowMarqueurs.ContainsKey(p_NumMarqueur) Then
            If Not Me._colRowMarqueurs(p_NumMarqueur).EstCharger Then
                If Not Me._colRowMarqueurs(p_NumMarqueur).Ajouter(CStr(p_NumMarqueur)) Then
                    l_frmConfigMarqueur.Dispose()
                    Exit Sub
                End If
            End If
            l_frmConfigMarqueur.Formulaire_Configurer(eModeSaisie.Modification, Me._colRowMarqueurs(p_NumMarqueur))
        Else
            l_frmConfigMarqueur.Formulaire_Configurer(eModeSaisie.Modification, Nothing)
        End If
        ' The dialog is disposed after the result is read, whatever the result.
        If l_frmConfigMarqueur.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.Controle_Actualiser()
            If l_frmConfigMarqueur.Force_Actualisation Then
                Me.Formulaire_Conteneur.Force_Actualisation = True
            End If
        End If
        l_frmConfigMarqueur.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the picker on the shared palette, preselecting the text box's current back colour.
    ''' Only an OK result writes the chosen colour back to the box.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker(ByVal p_TextBox As CalreVo.Controls.VSTextBox)
        Dim l_frmCouleurPicker As New frmColorPicker()
        l_frmCouleurPicker.StartPosition = FormStartPosition.CenterScreen
        l_frmCouleurPicker.ShowInTaskbar = False
        l_frmCouleurPicker.Formulaire_Configurer(Me._oPalette, p_TextBox.BoxRoBackColor)
        If l_frmCouleurPicker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            p_TextBox.BoxRoBackColor = l_frmCouleurPicker.CouleurChoisie
        End If
        l_frmCouleurPicker.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Asks the container to refresh only when the track value differs from the stored width
    ''' divided by 15. _oPlanning is assigned before the track bar is set in Controle_Charger, so
    ''' loading also passes through this check. An in-range stored width matches and changes
    ''' nothing.
    ''' </summary>
    Private Sub trk_Marqueur_Largeur_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trk_Marqueur_Largeur.ValueChanged
        If Not Me._oPlanning Is Nothing Then
            If (Me._oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Configuration, eSousChapitreSysRegistre_General.AspectGraphique, eCleSysRegistre_Taches.LargeurMarqueur) \ 15S) <> Me.trk_Marqueur_Largeur.Value Then
                If Not Me._frmFormConteneur Is Nothing Then
                    Me._frmFormConteneur.Force_Actualisation = True
                End If
            End If
        End If
    End Sub
End Class
