Namespace CalreVo.Kernel

    ''' <summary>
    ''' Fenêtre de progression des traitements longs : un titre, un état, une barre de 0 à 100
    ''' et, sur demande, un bouton Annuler dont le clic est lu par ArretDemande.
    ''' </summary>
    Public Class claProgression

#Region " Déclarations "

        Private _frmProgression As frmProgression
        Private _strTitre As String = ""
        Private _strEtat As String = ""
        Private _strTexte As String = ""
        Private _intValeur As Integer
        Private _blnBoutonAnnuler As Boolean
        Private _blnArretDemande As Boolean

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Titre de la fenêtre.
        ''' </summary>
        Public Property Titre() As String
            Get
                Return _strTitre
            End Get
            Set(ByVal value As String)
                _strTitre = value
                f_Afficher()
            End Set
        End Property

        ''' <summary>
        ''' Libellé placé devant le texte de l'étape.
        ''' </summary>
        Public Property EtatText() As String
            Get
                Return _strEtat
            End Get
            Set(ByVal value As String)
                _strEtat = value
                f_Afficher()
            End Set
        End Property

        ''' <summary>
        ''' Montre le bouton Annuler.
        ''' </summary>
        Public Property AfficherBoutonAnnuler() As Boolean
            Get
                Return _blnBoutonAnnuler
            End Get
            Set(ByVal value As Boolean)
                _blnBoutonAnnuler = value
                f_Afficher()
            End Set
        End Property

        ''' <summary>
        ''' Vrai quand la fenêtre est affichée (entre Start et Stop).
        ''' </summary>
        Public ReadOnly Property Visible() As Boolean
            Get
                Return _frmProgression IsNot Nothing AndAlso Not _frmProgression.IsDisposed AndAlso _frmProgression.Visible
            End Get
        End Property

        ''' <summary>
        ''' Vrai quand l'utilisateur a cliqué sur Annuler depuis le dernier Start.
        ''' </summary>
        Public ReadOnly Property ArretDemande() As Boolean
            Get
                Return _blnArretDemande
            End Get
        End Property

        ''' <summary>
        ''' Pourcentage affiché par la barre.
        ''' </summary>
        Public ReadOnly Property Valeur_Courante1() As Integer
            Get
                Return _intValeur
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Affiche la fenêtre ; la demande d'arrêt est remise à faux.
        ''' </summary>
        Public Sub Start()
            _blnArretDemande = False
            If _frmProgression Is Nothing OrElse _frmProgression.IsDisposed Then
                _frmProgression = New frmProgression
                AddHandler _frmProgression.btn_Annuler.Click, AddressOf f_Annuler_Click
            End If
            f_Afficher()
            If Not _frmProgression.Visible Then _frmProgression.Show()
            _frmProgression.BringToFront()
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Passe la barre à p_intPourcent (borné à 0..100) et affiche le texte de l'étape ; le
        ''' clic sur Annuler en attente est traité.
        ''' </summary>
        Public Sub ModifierProgression1(ByVal p_intPourcent As Integer, ByVal p_strTexte As String)
            _intValeur = Math.Max(0, Math.Min(100, p_intPourcent))
            _strTexte = p_strTexte
            f_Afficher()
            If Me.Visible Then Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Cache la fenêtre.
        ''' </summary>
        Public Sub [Stop]()
            If Me.Visible Then _frmProgression.Hide()
        End Sub

        ' Recopie l'état dans la fenêtre si elle existe
        Private Sub f_Afficher()
            If _frmProgression Is Nothing OrElse _frmProgression.IsDisposed Then Exit Sub
            _frmProgression.Text = _strTitre
            _frmProgression.lbl_Etat.Text = _strEtat
            _frmProgression.lbl_Texte.Text = _strTexte
            _frmProgression.prg_Progression.Value = _intValeur
            _frmProgression.btn_Annuler.Visible = _blnBoutonAnnuler
            _frmProgression.btn_Annuler.Enabled = Not _blnArretDemande
            _frmProgression.Refresh()
        End Sub

        Private Sub f_Annuler_Click(ByVal sender As Object, ByVal e As EventArgs)
            _blnArretDemande = True
            _frmProgression.btn_Annuler.Enabled = False
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' La fenêtre de claProgression.
    ''' </summary>
    Friend Class frmProgression
        Inherits Form

        Friend WithEvents lbl_Etat As Label
        Friend WithEvents lbl_Texte As Label
        Friend WithEvents prg_Progression As ProgressBar
        Friend WithEvents btn_Annuler As Button

        Public Sub New()
            Me.lbl_Etat = New Label
            Me.lbl_Texte = New Label
            Me.prg_Progression = New ProgressBar
            Me.btn_Annuler = New Button
            Me.SuspendLayout()

            Me.lbl_Etat.Location = New Point(12, 12)
            Me.lbl_Etat.Size = New Size(80, 20)
            Me.lbl_Texte.Location = New Point(96, 12)
            Me.lbl_Texte.Size = New Size(300, 20)
            Me.prg_Progression.Location = New Point(12, 40)
            Me.prg_Progression.Size = New Size(384, 20)
            Me.prg_Progression.Minimum = 0
            Me.prg_Progression.Maximum = 100
            Me.btn_Annuler.Location = New Point(296, 70)
            Me.btn_Annuler.Size = New Size(100, 26)
            Me.btn_Annuler.Text = "Annuler"

            Me.ClientSize = New Size(408, 106)
            Me.Controls.AddRange(New Control() {Me.lbl_Etat, Me.lbl_Texte, Me.prg_Progression, Me.btn_Annuler})
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.TopMost = True
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
