' Dialog for entering a public holiday: its date, label, default-selection flag and the group it
' belongs to. The constructor stores the bag and planning objects, builds the controls and
' localizes the captions, title and icon. The caller then fills the group combo through
' Liste_Groupe, calls Formulaire_Configurer with the mode and year, and sets or reads the
' properties. It checks DialogResult once OK, Cancel or Escape has hidden the form. OK is refused
' while the label is blank, so an accepted dialog always carries a non-blank label.
Option Explicit On
Imports System.Windows.Forms

Public Class frm_DetailJourFerie

    ' ==========================================================================================
    ' Déclaration des variables internes
    ' ==========================================================================================

    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning
    Private _ModeSaise As eModeSaisie
    ''' <summary>
    ''' Year passed to Formulaire_Configurer; it stays -1 until that call.
    ''' </summary>
    Private _intAnneeCourante As Integer = -1

    ''' <summary>
    ''' The window icon is made once and shared by every instance, so opening the form again
    ''' creates no new icon handle.
    ''' </summary>
    Private Shared _oIconeListe As System.Drawing.Icon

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
    ''' Maps to the date picker, whose range Formulaire_Configurer limits to a single year.
    ''' </summary>
    Public Property [Date]() As DateTime
        Get
            [Date] = dte_JourFerie.BoxDate
        End Get
        Set(ByVal Value As DateTime)
            dte_JourFerie.BoxDate = Value
        End Set
    End Property

    Public Property Libelle() As String
        Get
            Libelle = txt_Libelle.BoxText
        End Get
        Set(ByVal Value As String)
            txt_Libelle.BoxText = Value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Checked = chk_Defaut.Checked
        End Get
        Set(ByVal Value As Boolean)
            chk_Defaut.Checked = Value
        End Set
    End Property

    Public Property Groupe() As Integer
        Get
            ' Parses the selected cboItem's Valeur back to the integer key given in Liste_Groupe;
            ' with nothing selected the cast yields Nothing and reading Valeur throws, so an item
            ' must be selected first.
            Groupe = Integer.Parse(DirectCast(cbo_Groupe.SelectedItem(), cboItem).Valeur)
        End Get
        Set(ByVal Value As Integer)
            Dim i As Integer

            ' The loop runs to the end, so if several entries share the key the last one is
            ' selected; with no match the current selection is kept.
            For i = 0 To cbo_Groupe.Items.Count - 1
                If cbo_Groupe.Items(i).valeur = Value Then
                    cbo_Groupe.SelectedIndex = i
                End If
            Next
        End Set
    End Property

    Public WriteOnly Property Liste_Groupe() As SortedList(Of Integer, String)
        Set(ByVal value As SortedList(Of Integer, String))
            Dim iKey As Integer

            'On consomme la liste des libelle des groupes
            cbo_Groupe.Items.Clear()
            ' SortedList enumerates keys in ascending order, so each entry shows its label and
            ' carries its key in key order; for keys 3 and 1 the combo lists key 1 then key 3, and
            ' key 1 is selected.
            For Each iKey In value.Keys
                cbo_Groupe.Items.Add(New cboItem(value.Item(iKey), iKey))
            Next
            ' An empty list leaves nothing selected, so Groupe cannot be read until an entry
            ' exists and is chosen.
            If cbo_Groupe.Items.Count > 0 Then
                cbo_Groupe.SelectedIndex = 0
            End If
        End Set
    End Property

    ' ==========================================================================================
    ' Méthodes publiques
    ' ==========================================================================================

    Public Sub Formulaire_Configurer(ByVal p_ModeSaisie As eModeSaisie, ByVal p_intAnnee As Integer)

        _ModeSaise = p_ModeSaisie

        Select Case _ModeSaise

            Case eModeSaisie.Modification
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3005", "Modification d'un jour férié")
            Case eModeSaisie.Creation
                Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3006", "Création d'un jour férié")
        End Select

        ' For year Y the picker accepts only 1 January to 31 December of Y, so a holiday cannot be
        ' moved into another year.
        dte_JourFerie.MinDate = New DateTime(p_intAnnee, 1, 1)
        dte_JourFerie.MaxDate = New DateTime(p_intAnnee, 12, 31)

        _intAnneeCourante = p_intAnnee

    End Sub

    ' ==========================================================================================
    ' Méthodes privées
    ' ==========================================================================================

    Private Sub Formulaire_Localiser()

        txt_Libelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3007", "Libellé du jour férié")
        chk_Defaut.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3008", "Sélectionné par défaut")
        dte_JourFerie.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3009", "Date du jour férié")
        cbo_Groupe.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#3010", "Groupe de rattachement")
        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2000", "Valider")
        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

        ' Default title; Formulaire_Configurer replaces it for creation and modification, because
        ' it runs after the constructor.
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3247", "Détail d'un jour férié")

        ' The first instance to be localized creates the icon, and later instances reuse it.
        If _oIconeListe Is Nothing Then _oIconeListe = System.Drawing.Icon.FromHandle(My.Resources.Images.calendrier_liste16.GetHicon)
        Me.Icon = _oIconeListe

    End Sub

    ' ==========================================================================================
    ' Evènements composants
    ' ==========================================================================================

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        ' Trimming makes a label of only spaces count as empty; the warning returns without
        ' setting DialogResult, so the dialog stays open for correction.
        If txt_Libelle.BoxText.Trim.Length = 0 Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3243", "Le libelle est obligatoire"), _
                            _oBag.Local.GetText(My.Resources.ID_RES, "_#2193", "Attention"), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
    Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub
    Private Sub frm_DetailJourFerie_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape has the same effect as Cancel.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If
    End Sub
End Class
