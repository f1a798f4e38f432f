' Dialog where the user ticks copy options held in an sOptionsCopie value. The constructor
' localises the captions through the bag's text lookup. Formulaire_Configurer stores the title,
' message, starting options and which three optional boxes to show, then calls Formulaire_Agencer
' to seed, hide and resize. Each CheckedChanged handler writes its flag into _sOptions at once,
' and OK copies the visible boxes again before hiding the form, so the caller reads Options after
' the dialog returns. Configuration must come before showing, because Agencer reads _sOptions.
Imports DirectPlanning.ToolsCS.Bag

Public Class frmOptionsCopie

#Region "Variables"
    Private _oBag As claBag

    Private _strTitre, _strTexte As String
    ''' <summary>
    ''' Flags being edited: seeded by Formulaire_Configurer, changed by the checkbox handlers and
    ''' OK, and returned by Options.
    ''' </summary>
    Private _sOptions As sOptionsCopie
    ''' <summary>
    ''' The annual and holiday boxes default to visible and the weekly box to hidden, but
    ''' Formulaire_Configurer's optional parameters default all three to visible.
    ''' </summary>
    Private _blnAfficheAnnuelle As Boolean = True
    Private _blnAfficheFeries As Boolean = True
    Private _blnAfficheSemaineType As Boolean

#End Region

#Region "Propriétés"
    Public ReadOnly Property Options() As sOptionsCopie
        Get
            Return Me._sOptions
        End Get
    End Property

    Public Property DisplayAnnuelle() As Boolean
        Get
            Return _blnAfficheAnnuelle
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheAnnuelle = value
        End Set
    End Property

    Public Property DisplayFeries() As Boolean
        Get
            Return _blnAfficheFeries
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheFeries = value
        End Set
    End Property

    Public Property DisplaySemaine() As Boolean
        Get
            Return _blnAfficheSemaineType
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheSemaineType = value
        End Set
    End Property

#End Region

#Region "Evènements"

    Public Sub New(ByRef p_oBag As claBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me._oBag = p_oBag
        ' Captions are set here, before any configuration, so they exist even if
        ' Formulaire_Configurer is never called.
        Formulaire_Localiser()
    End Sub
    Private Sub frmCalendrierRessouces_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, whereas the two buttons only hide it.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#End Region

#Region "Méthodes"

    Public Sub Formulaire_Configurer(ByVal p_Titre As String, ByVal p_Texte As String, ByVal p_Options As sOptionsCopie, Optional ByVal p_blnAffiche_Annuelle As Boolean = True, Optional ByVal p_blnAffiche_Feries As Boolean = True, Optional ByVal p_blnAffiche_Semaine As Boolean = True)
        ' La section Sub permet de configurer le formulaire
        _strTitre = p_Titre
        _strTexte = p_Texte
        _sOptions = p_Options
        _blnAfficheAnnuelle = p_blnAffiche_Annuelle
        _blnAfficheFeries = p_blnAffiche_Feries
        _blnAfficheSemaineType = p_blnAffiche_Semaine
        Formulaire_Agencer()
    End Sub

    Public Sub Formulaire_Agencer()
        Me.Text = _strTitre
        Me.lbl_Message.Text = _strTexte
        Me.grp_Options.SuspendLayout()
        ' The annual and holiday boxes always start unticked, whatever the incoming options say.
        ' Setting Checked raises CheckedChanged, which writes the value back into _sOptions.
        Me.chk_Semaine_Annuelle.Checked = False
        Me.chk_Semaine_Hebdo.Checked = _sOptions.blnSemaineHebdo
        Me.chk_Horaires_Jours_Imposes.Checked = _sOptions.blnJoursExceptionnels
        Me.chk_Jour_Feries.Checked = False

        ' Keeps these two flags in step with the unticked boxes above.
        _sOptions.blnJoursFeries = False
        _sOptions.blnSemaineAnnuelle = False

        Me.chk_Semaine_Annuelle.Visible = _blnAfficheAnnuelle
        Me.chk_Jour_Feries.Visible = _blnAfficheFeries
        Me.chk_Semaine_Hebdo.Visible = _blnAfficheSemaineType

        ' Each hidden box takes its own height off both the form and the group. For example,
        ' hiding two 17-pixel boxes shrinks each by 34.
        If Not _blnAfficheAnnuelle Then
            Me.Height = Me.Height - Me.chk_Semaine_Annuelle.Height
            Me.grp_Options.Height = Me.grp_Options.Height - Me.chk_Semaine_Annuelle.Height
        End If
        If Not _blnAfficheFeries Then
            Me.Height = Me.Height - Me.chk_Jour_Feries.Height
            Me.grp_Options.Height = Me.grp_Options.Height - Me.chk_Jour_Feries.Height
        End If
        If Not _blnAfficheSemaineType Then
            Me.Height = Me.Height - Me.chk_Semaine_Hebdo.Height
            Me.grp_Options.Height = Me.grp_Options.Height - Me.chk_Semaine_Hebdo.Height
        End If
        ' The flag follows the weekly box's visibility, not its tick. When the box is visible, OK
        ' later replaces this value with the box state through f_EnregistreOptions.
        _sOptions.blnSemaineHebdo = _blnAfficheSemaineType
        Me.grp_Options.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Each caption is fetched by key, with the French text as the fallback.
    ''' </summary>
    Public Sub Formulaire_Localiser()
        'Boutons
        Me.btn_Annuler.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0681", "Annuler")
        Me.btn_OK.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1026", "OK")

        'Contrôle
        Me.chk_Semaine_Annuelle.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3131", "Semaine type annuelle")
        Me.chk_Semaine_Hebdo.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3133", "Semaine type hebdomadaire")
        Me.chk_Horaires_Jours_Imposes.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3134", "Horaire journalier imposé (jour type ou horaire exceptionnel)")
        Me.chk_Jour_Feries.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3135", "Jours fériés")
    End Sub

    ''' <summary>
    ''' Only visible boxes are copied. chk_Horaires_Jours_Imposes is never hidden here, so it is
    ''' always copied.
    ''' </summary>
    Private Sub f_EnregistreOptions()
        If Me.chk_Semaine_Annuelle.Visible Then _sOptions.blnSemaineAnnuelle = Me.chk_Semaine_Annuelle.Checked
        If Me.chk_Semaine_Hebdo.Visible Then _sOptions.blnSemaineHebdo = Me.chk_Semaine_Hebdo.Checked
        If Me.chk_Horaires_Jours_Imposes.Visible Then _sOptions.blnJoursExceptionnels = Me.chk_Horaires_Jours_Imposes.Checked
        If Me.chk_Jour_Feries.Visible Then _sOptions.blnJoursFeries = Me.chk_Jour_Feries.Checked
    End Sub

#End Region

#Region "Evènements contrôles"

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' At least one box must be ticked. All four are tested, hidden ones included, so a hidden
        ' weekly box ticked from the incoming options counts.
        If Not (Me.chk_Horaires_Jours_Imposes.Checked Or _
                    Me.chk_Jour_Feries.Checked Or _
                    Me.chk_Semaine_Annuelle.Checked Or _
                    Me.chk_Semaine_Hebdo.Checked) Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3179", "Vous devez au moins avoir sélectionner une option"), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            f_EnregistreOptions()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' Hide rather than Close keeps the form alive, so the caller can still read Options
            ' once ShowDialog returns.
            Me.Hide()
        End If
    End Sub
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Cancel does not undo changes the CheckedChanged handlers have already written into
        ' _sOptions.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' These four handlers keep _sOptions current on every tick, including the ones
    ''' Formulaire_Agencer makes while seeding the boxes.
    ''' </summary>
    Private Sub chk_Semaine_Annuelle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Semaine_Annuelle.CheckedChanged
        _sOptions.blnSemaineAnnuelle = chk_Semaine_Annuelle.Checked
    End Sub

    Private Sub chk_Semaine_Hebdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Semaine_Hebdo.CheckedChanged
        _sOptions.blnSemaineHebdo = chk_Semaine_Hebdo.Checked
    End Sub

    Private Sub chk_Horaires_Jours_Imposes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Horaires_Jours_Imposes.CheckedChanged
        _sOptions.blnJoursExceptionnels = chk_Horaires_Jours_Imposes.Checked
    End Sub

    Private Sub chk_Jour_Feries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Jour_Feries.CheckedChanged
        _sOptions.blnJoursFeries = chk_Jour_Feries.Checked
    End Sub
#End Region

End Class
