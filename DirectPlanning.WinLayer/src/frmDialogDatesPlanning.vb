' Runs a dialog where the user edits the start and end dates that bound planning assistance, and
' the minimum number of days between them. The constructor stores the bag and planning object and
' translates the captions. The caller must then call Formulaire_Configurer to load the current
' dates and the registry delta before showing the form. Change and validation handlers keep the
' end date at least that many days after the start by moving the end date forward. OK validates
' the input and hides the form with an OK result, while Cancel or Escape hides it with a Cancel
' result; the chosen values are then read through the read-only properties.
Imports System.ComponentModel

Public Class frmDialogDatesPlanning

#Region "Variables"
    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Last delta value acted upon. It is set when the data loads and updated only when the days
    ''' field is validated with a different value.
    ''' </summary>
    Private _intNbJourDeltaCourant As Integer

#End Region

#Region "Propriétés"

    Public ReadOnly Property Date_DebutPlanification() As Date
        Get
            Return dte_Debut_Planif.BoxDate
        End Get
    End Property

    Public ReadOnly Property Date_FinPlanification() As Date
        Get
            Return dte_Fin_Planif.BoxDate
        End Get
    End Property

    ''' <summary>
    ''' Returns the days field as the user left it, not the registry value.
    ''' </summary>
    Public ReadOnly Property Nb_Jour_Diff() As Integer
        Get
            Return txt_NbJours_Diff.Value
        End Get
    End Property


#End Region

#Region "New, Load et Localisation"

    ''' <summary>
    ''' The bag must be stored before Formulaire_Localiser runs, because every caption is fetched
    ''' through it. No data is loaded here.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        _oBag = p_oBag
        _oPlanning = p_oPlanning

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.Formulaire_Localiser()
    End Sub

    Public Sub Formulaire_Configurer()
        Me.Formulaire_Charger_Donnees()
    End Sub

    Private Sub Formulaire_Localiser()

        grp_Dates_Planif.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2003", "Dates limites de l'aide à la planification et de l'ordonnancement")
        dte_Debut_Planif.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2004", "Date de début de l'aide à la planification :")
        dte_Fin_Planif.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2005", "Date de fin de l'aide à la planification :")
        txt_NbJours_Diff.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2006", "Nombre de jours minimum entre la date de début et la date de fin :")
        lbl_Debut_Planif.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2007", "Ligne verticale bleue")
        lbl_Fin_Planif.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2008", "Ligne verticale rose")
        btn_OK.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK")
        btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2009", "Définir les dates de limites de l'aide à la planification")

    End Sub

    Private Sub Formulaire_Charger_Donnees()

        ' True fetches the start date and False fetches the end date from the planning object.
        dte_Debut_Planif.BoxDate = Me._oPlanning.IndusTache_GetDatesPlanification(True)
        dte_Fin_Planif.BoxDate = Me._oPlanning.IndusTache_GetDatesPlanification(False)
        ' The field and the tracked delta start from the same registry value, so validating an
        ' unchanged field does nothing.
        txt_NbJours_Diff.Value = Me._oPlanning.SysRegistre.Delta_Jours_Ordonancement
        _intNbJourDeltaCourant = Me._oPlanning.SysRegistre.Delta_Jours_Ordonancement
    End Sub

#End Region

#Region "Formulaire"


    ''' <summary>
    ''' Checks run in order and stop at the first failure, showing one message. Example: start on
    ''' the 1st, end on the 5th and a delta of 7 give a DateDiff of 4, which is less than 7, so the
    ''' input is rejected.
    ''' </summary>
    Private Function Formulaire_Valider() As Boolean


        ' A box left empty holds the null date.
        If dte_Debut_Planif.IsNullDate Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2010", "La date de début ne peut pas être vide."), "DirectPlanning 2")
            Return False
        ElseIf dte_Fin_Planif.IsNullDate Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2011", "La date de fin ne peut pas être vide."), "DirectPlanning 2")
            Return False
        ElseIf dte_Debut_Planif.BoxDate >= dte_Fin_Planif.BoxDate Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2012", "La date de début ne peut pas être postérieure à la date de fin."), "DirectPlanning 2")
            Return False
        ElseIf DateDiff(DateInterval.Day, dte_Debut_Planif.BoxDate, dte_Fin_Planif.BoxDate) < txt_NbJours_Diff.Value Then
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2013", "Le nombre de jours entre les deux dates est inférieur à la limitation."), "DirectPlanning 2")
            Return False
        End If

        Return True
    End Function

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' When validation fails, the dialog stays open with the user's input intact.
        If Me.Formulaire_Valider() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' Hide does not dispose the form, so the values stay readable through the properties.
            Me.Hide()

        End If

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub frmDialogDatesPlanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape follows exactly the same path as the Cancel button.
            btn_Annuler_Click(Me, EventArgs.Empty)
        End If
    End Sub

#End Region


#Region "Evénement"

    Private Sub dte_Debut_Planif_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Debut_Planif.Validated
        Me.f_Met_A_Jour_Date_Debut()
    End Sub

    Private Sub dte_Fin_Planif_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Fin_Planif.Validated

    End Sub

    Private Sub dte_Fin_Planif_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dte_Fin_Planif.Validating
        Me.f_Met_A_Jour_Date_Fin()
    End Sub

    Private Sub dte_Debut_Planif_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dte_Debut_Planif.Validating

    End Sub

    Private Sub txt_NbJours_Diff_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NbJours_Diff.Validated
        ' Example: start on 1 March, end on 5 March, and the delta raised from 3 to 10. Since 5
        ' March is before 11 March, the end date becomes 11 March.
        If txt_NbJours_Diff.Value <> _intNbJourDeltaCourant Then
            _intNbJourDeltaCourant = txt_NbJours_Diff.Value
            If dte_Fin_Planif.BoxDate < dte_Debut_Planif.BoxDate.AddDays(txt_NbJours_Diff.Value) Then
                dte_Fin_Planif.BoxDate = dte_Debut_Planif.BoxDate.AddDays(txt_NbJours_Diff.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both the DateChanged and Validated handlers run the same rule, and repeating it changes
    ''' nothing once the dates satisfy it.
    ''' </summary>
    Private Sub dte_Debut_Planif_DateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Debut_Planif.DateChanged
        Me.f_Met_A_Jour_Date_Debut()
    End Sub

    Private Sub dte_Fin_Planif_DateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Fin_Planif.DateChanged
        Me.f_Met_A_Jour_Date_Fin()
    End Sub

    ''' <summary>
    ''' The start date is never changed and the end date is only moved forward. After the move the
    ''' condition is false, so a second call leaves the dates as they are.
    ''' </summary>
    Private Sub f_Met_A_Jour_Date_Fin()
        If dte_Fin_Planif.BoxDate < dte_Debut_Planif.BoxDate.AddDays(txt_NbJours_Diff.Value) Then
            dte_Fin_Planif.BoxDate = dte_Debut_Planif.BoxDate.AddDays(txt_NbJours_Diff.Value)
        End If
    End Sub
    ''' <summary>
    ''' The body is identical to f_Met_A_Jour_Date_Fin. The start handlers call this method and the
    ''' end handlers call the other one.
    ''' </summary>
    Private Sub f_Met_A_Jour_Date_Debut()

        If dte_Fin_Planif.BoxDate < dte_Debut_Planif.BoxDate.AddDays(txt_NbJours_Diff.Value) Then
            dte_Fin_Planif.BoxDate = dte_Debut_Planif.BoxDate.AddDays(txt_NbJours_Diff.Value)
        End If
    End Sub
#End Region
     
End Class
