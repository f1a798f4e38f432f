''' <summary>
''' Shows the same default display-mode choice as a plain dialog, with no custom shape or title
''' label. The constructor localizes the captions through _oBag.Local.GetText, then fills the combo
''' from the planning's MODE_AFFICHAGE rows, preselecting the one whose ID equals eAffichageDefaut.
''' The buttons only set DialogResult, and the caller reads Mode_Affichage_Selectionner once the
''' result is OK.
''' </summary>
Public Class frmDialogAssitantSelectionModeAfficheDefaut2

    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning

    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _oBag = p_oBag
        _oPlanning = p_oPlanning

        Formulaire_Configurer()

    End Sub
    Public ReadOnly Property Mode_Affichage_Selectionner() As Integer
        Get
            ' Meaningful only after an OK result, because btn_OK_Click refuses to validate while
            ' SelectedIndex is -1; Valeur is the stored ID_MODE_AFFICHAGE.
            Dim cbo_Item As cboItem = CType(cbo_Affichages.Items(cbo_Affichages.SelectedIndex), cboItem)
            Return CInt(cbo_Item.Valeur)
        End Get
    End Property
#Region "Initialisation"


    Public Sub Formulaire_Configurer()
        Formulaire_Localiser()
        Formulaire_Charger()
    End Sub

    Public Sub Formulaire_Localiser()
        cbo_Affichages.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1999", "Choix de votre mode d'affichage principal :")

        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2000", "Valider")

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2001", "Sélection du mode d'affichage par défaut")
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
#End Region
   

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' On a form shown with ShowDialog, setting DialogResult is enough to close it.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If cbo_Affichages.SelectedIndex < 0 Then Exit Sub
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
