''' <summary>
''' Shows a dialog where the user picks a default display mode among the planning's MODE_AFFICHAGE
''' rows. The constructor fills the combo, preselecting the row whose ID equals eAffichageDefaut,
''' then sets the captions through _obag.Local.GetText with French fallback texts. On load the
''' window is clipped to a path with rounded top-right and bottom-left corners, and that outline is
''' drawn onto the background image. Validate closes with OK only when an item is selected, while
''' Cancel or Escape closes with Cancel, and the caller then reads Mode_Affichage_Selectionner.
''' </summary>
Public Class frmDialogAssitantSelectionModeAfficheDefaut

    Private _obag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning

#Region "Initialisation et localisation"

    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _obag = p_oBag
        _oPlanning = p_oPlanning

        Formulaire_Initialiser()

        Formulaire_Localiser()
    End Sub

    Private Sub frmDialogAssistantTypePlanning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'On supprime les effets de redimensionnement
        Me.SuspendLayout()
        'Définition du Chemin pour le contour
        Dim CheminBackground As Graphics
        ' Both arcs use a 120 by 120 box, so each rounded corner has a 60-pixel radius; on a 400
        ' by 300 form, the top-right arc runs from (340,0) to (400,60).
        Dim Chemin As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
        Chemin.AddLine(0, 0, Me.Width, 0)
        Chemin.AddArc(New Rectangle((Me.Width - 120), 0, 120, 120), -90, 90)
        Chemin.AddLine(Me.Width, 0, Me.Width, Me.Height)
        Chemin.AddLine((Me.Width - 120), Me.Height, 120, Me.Height)
        Chemin.AddArc(New Rectangle(0, (Me.Height - 120), 120, 120), 90, 90)
        Chemin.AddLine(0, 0, Me.Height, 0)

        ' Graphics.FromImage needs a BackgroundImage set on the form, and the outline drawn here
        ' alters that image itself.
        CheminBackground = Graphics.FromImage(Me.BackgroundImage)
        Using oPen As New Pen(Brushes.Black, 2)
            CheminBackground.DrawPath(oPen, Chemin)
        End Using
        CheminBackground.DrawImage(Me.BackgroundImage, New Point(0, 0))
        CheminBackground.Dispose()
        ' Setting Region hides the window outside the path and ignores clicks there, which gives
        ' the rounded shape.
        Me.Region = New Region(Chemin)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Chemin.Dispose()

        ' On Réactive les effets de redimensionnement
        Me.ResumeLayout(False)

    End Sub

    Private Sub Formulaire_Initialiser()
        Formulaire_Charger()
    End Sub

    Public Sub Formulaire_Localiser()

        cbo_Affichages.LabelText = _obag.Local.GetText(My.Resources.ID_RES, "_#1999", "Choix de votre mode d'affichage principal :")

        btnAnnuler.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btnOuvrir.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#2000", "Valider")

        Me.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#2001", "Sélection du mode d'affichage par défaut")
        lbl_Titre.Text = _obag.Local.GetText(My.Resources.ID_RES, "_#2002", "Quel est votre mode d'affichage par défaut ?")


    End Sub

#End Region

#Region "fonctionnement"
    Public Sub Formulaire_Charger()
        Dim oModeAffichage As dsModeAffichage0.MODE_AFFICHAGERow
        Dim cbo_Item As cboItem
        Dim i As Integer

        cbo_Affichages.Items.Clear()

        'On boucle sur la table des modes d'affichage pour charger la combo 
        For Each oModeAffichage In _oPlanning.dsModeAffichage.MODE_AFFICHAGE

            cbo_Item = New cboItem(oModeAffichage.LIB_MODE_AFFICHAGE, oModeAffichage.ID_MODE_AFFICHAGE)
            i = cbo_Affichages.Items.Add(cbo_Item)
            'On séléctionne le mode d'affichage par defaut
            If oModeAffichage.ID_MODE_AFFICHAGE = eTypeDefaultModeAffichage.eAffichageDefaut Then
                cbo_Affichages.SelectedIndex = i
            End If
        Next
    End Sub
    Public ReadOnly Property Mode_Affichage_Selectionner() As Integer
        Get
            ' Meaningful only after an OK result, since btnOuvrir_Click refuses to validate while
            ' SelectedIndex is -1; Valeur holds the ID_MODE_AFFICHAGE stored at load.
            Dim cbo_Item As cboItem = CType(cbo_Affichages.Items(cbo_Affichages.SelectedIndex), cboItem)
            Return CInt(cbo_Item.Valeur)
        End Get
    End Property

   

#End Region

   
    Private Sub btnOuvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOuvrir.Click
        If cbo_Affichages.SelectedIndex < 0 Then Exit Sub
        Me.DialogResult = DialogResult.OK
        ' Hiding keeps the instance alive, so the caller can still read
        ' Mode_Affichage_Selectionner after ShowDialog returns.
        Me.Hide()
    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub
    Private Sub frmDialogAssistantTypePlanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape goes through the cancel handler, so it behaves exactly like the Annuler
            ' button.
            btnAnnuler_Click(Me, System.EventArgs.Empty)
        End If
    End Sub
End Class
