' Dialog for entering a group's label, in creation or modification mode. The constructor stores
' the shared bag and planning objects, builds the controls, and then localizes their captions
' through the bag's text lookup, so the bag must be assigned before that localization runs. The
' caller then calls Formulaire_Configurer to pick the title for the mode, shows the form, and
' reads Libelle once a button has set DialogResult.
Option Strict Off
Option Explicit On

Public Class frm_DetailGroupe

    ' ==========================================================================================
    ' Déclaration des variables internes
    ' ==========================================================================================

    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning   '(réflexion à gérer plutot par autre chose, mais impossible avec un simple droit de lecture)
    ''' <summary>
    ''' Set by Formulaire_Configurer and read only there, to choose the window title.
    ''' </summary>
    Private _ModeSaise As eModeSaisie


    ' ==========================================================================================
    ' Declaration auto-properties
    ' ==========================================================================================

    Public Sub New(ByRef p_oBag As claBag, _
                   ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        ' --- Renseignement des variables internes ---

        _oBag = p_oBag
        _oPlanning = p_oPlanning

        ' --- Initialisation composants ----

        InitializeComponent()

        ' --- Localisation des controles ------
        Formulaire_Localiser()

    End Sub

    ''' <summary>
    ''' Reads and writes straight through the text box, so the value is whatever the user last
    ''' typed, untrimmed.
    ''' </summary>
    Public Property Libelle() As String
        Get
            Libelle = txt_Libelle.BoxText
        End Get
        Set(ByVal Value As String)
            txt_Libelle.BoxText = Value
        End Set
    End Property


    ' ==========================================================================================
    ' Méthodes publiques
    ' ==========================================================================================

    Public Sub Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie)

        _ModeSaise = p_ModeSaisie

        ' Any mode other than these two leaves the title as the designer set it.
        Select Case _ModeSaise

            Case eModeSaisie.Modification
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3002", "Modification d'un groupe")
            Case eModeSaisie.Creation
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3003", "Création d'un groupe")
        End Select

    End Sub

    ' ==========================================================================================
    ' Méthodes privées
    ' ==========================================================================================

    Private Sub Formulaire_Localiser()

        txt_Libelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3004", "Libellé du groupe")
        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2000", "Valider")
        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

    End Sub

    ' ==========================================================================================
    ' Evènements composants
    ' ==========================================================================================

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' Hiding rather than closing keeps the form and its controls alive, so the caller can
        ' still read Libelle after the dialog returns; unlike the holiday dialog, no check is made
        ' on the label here.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
