Imports CalreVo.DirectPlanning.Kernel2
Imports CalreVo.DirectPlanning.Kernel2.Outils
Imports CalreVo.DirectPlanning.Kernel2.Common
Imports CalreVo.DirectPlanning.Data2
Imports CalreVo.DirectPlanning.Data2.Reference
Imports CalreVo.DirectPlanning.Kernel2.Common.DateTimeTools

''' <summary>
''' Callers call Formulaire_Configurer after construction, then read Type_Report and either Report
''' or Date_Report once the result is OK.
''' </summary>
Public Class frmDialogReporterTache

#Region "Variable privée"
    Private _oBag As claBag
#End Region

#Region "Propriété publique"
    Public ReadOnly Property Report() As Integer
        Get
            Report = CType(txt_Report.Value, Integer)
            ' The sign carries the direction: 3 with Avancer checked gives -3, so callers receive
            ' one signed amount instead of a separate flag.
            If rdoAvancer.Checked Then Report = Report * -1
        End Get
    End Property
    Public ReadOnly Property Date_Report() As Date
        Get
            Date_Report = dte_Date_Report.BoxDate
        End Get
    End Property
    Public ReadOnly Property Type_Report() As eTypeReport
        Get
            ' Si la propriété SelectedValue est nothing et que la propriété SelectedIndex = -1
            If IsNothing(cboChoixUnite.SelectedValue) Then
                ' The list holds only hours, days and weeks, so DATE_HEURE is never a selectable
                ' item and is read back only through this fallback when nothing is selected.
                Type_Report = eTypeReport.DATE_HEURE
            Else
                Type_Report = CType(cboChoixUnite.SelectedValue, eTypeReport)
            End If
        End Get
    End Property
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' CONSTRUCTEUR
    ''' </summary>
    ''' <param name="p_oBag"></param>
    Public Sub New(ByRef p_oBag As claBag)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        _oBag = p_oBag

        ' Both calls go through _oBag, so it must be assigned before either one runs.
        Formulaire_Localiser()
        Formulaire_Initialiser()

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Méthode permettant de configurer le formulaire.
    ''' </summary>
    ''' <param name="p_TypeReport">Un type de report.</param>
    Public Sub Formulaire_Configurer(ByVal p_TypeReport As eTypeReport)
        ' Affecte une valeur par défaut à la zone de report.
        txt_Report.Value = 0
        ' Sélection de l'item contenant le type de Report.
        cboChoixUnite.SelectedValue = CInt(p_TypeReport)
        '
        pnl_Standard.Visible = Not (p_TypeReport = eTypeReport.DATE_HEURE)
        ' Both panels sit at the same spot on the form; exactly one is shown, chosen by the report
        ' type.
        pnl_Date.Visible = (p_TypeReport = eTypeReport.DATE_HEURE)
        'Limitateur de valeurs
        Select Case p_TypeReport
            ' 168 hours is one week. DATE_HEURE sets no limit and leaves the previous MaxValue in
            ' place, which does not matter because the text box is hidden then.
            Case eTypeReport.HEURE : txt_Report.MaxValue = 168
            Case eTypeReport.JOUR : txt_Report.MaxValue = 31
            Case eTypeReport.SEMAINE : txt_Report.MaxValue = 52
        End Select
        ' Met le focus sur le bon champ de saisie selon la valeur du Report.
        If p_TypeReport <> eTypeReport.DATE_HEURE Then
            txt_Report.Focus()
        Else
            dte_Date_Report.BoxDate = Now
            dte_Date_Report.Focus()
        End If

    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Méthode permettant de localiser la fenêtre de message.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        rdoAvancer.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2019", "Avancer")
        rdoReporter.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1630", "Reporter")
        btn_OK.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1026", "OK")
        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0681", "Annuler")
        txt_Report.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2020", "Dans")
        dte_Date_Report.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2021", "Reporter à la date du ")
        Me.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2022", "Reporter ou avancer une tâche")

    End Sub
    ''' <summary>
    ''' Méthode permettant d'initialiser le formulaire.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        ' Définition de la source de données.
        cboChoixUnite.DataSource = Nothing

        ' Item values are stored as Integer, so SelectedValue must also be set with CInt; a boxed
        ' enum would not equal a boxed Integer and would select nothing.
        Dim oList As New List(Of cboItem)

        oList.Add(New cboItem(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0698", "Heures"), CType(eTypeReport.HEURE, Integer)))
        oList.Add(New cboItem(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0419", "Jours"), CType(eTypeReport.JOUR, Integer)))
        oList.Add(New cboItem(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0700", "Semaines"), CType(eTypeReport.SEMAINE, Integer)))

        'Définition de la propriété DisplayMember et ValueMemeber du composant combobox.
        cboChoixUnite.DisplayMember = "Affichage"
        ' These names are resolved by reflection against cboItem, so they must match its property
        ' names exactly.
        cboChoixUnite.ValueMember = "Valeur"
        '
        cboChoixUnite.DataSource = oList
        ' Définition de la valeur sélectionnée lors du dessin du formulaire.        
        cboChoixUnite.SelectedValue = CInt(eTypeReport.HEURE)

    End Sub

    ''' <summary>
    ''' Méthode permettant de contrôler les champs de saisie du formulaire.
    ''' </summary>
    ''' <returns>True ou False</returns>
    Private Function Formulaire_Controler() As Boolean
        ' Contrôle avancement/Report = 0
        If Type_Report = eTypeReport.DATE_HEURE And dte_Date_Report.IsNullDate Then
            Return False
        ElseIf Not (Type_Report = eTypeReport.DATE_HEURE) And txt_Report.Value = 0 Then
            ' An empty entry reads 0.
            Return False
        End If

        Return True
    End Function

#End Region

#Region "Event handlers"
    ''' <summary>
    ''' Clique sur le bouton OK
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Une quantité que sa zone refuse (avec son message) garde la fenêtre ouverte : Mono clique
        ' OK malgré le refus
        If Not (Type_Report = eTypeReport.DATE_HEURE) AndAlso Not txt_Report.Validate() Then Exit Sub
        If Formulaire_Controler() = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        ElseIf Type_Report = eTypeReport.DATE_HEURE Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2888", "Le champs date doit être saisi."), _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2193", "Attention."), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1572", "Le champ '%1' doit être saisi", txt_Report.LabelText), _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2193", "Attention."), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub rdoAvancer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        txt_Report.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0242", "De")
    End Sub

    Private Sub rdoReporter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        txt_Report.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2020", "Dans")
    End Sub

    Private Sub frmDialogReporterTache_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape reaches this handler even when a child control has focus, because KeyPreview
            ' is enabled.
            Call Me.btn_Annuler_Click(Me, EventArgs.Empty)
        End If
    End Sub

#End Region

End Class
