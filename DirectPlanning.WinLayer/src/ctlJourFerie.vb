''' <summary>
''' Edits one holiday entry: a label in a text box and a day in a date picker limited to one year.
''' Setting a property pushes the value into its child control, while Validate and the two Validated
''' handlers copy control contents back into the private fields. Validate returns False and leaves
''' Valid False when the label is blank or the date is empty. The delete button only raises
''' Supprime, so removing the control is up to whoever holds it.
''' </summary>
Public Class ctlJourFerie

    Private _strCode As String
    Private _strLibelle As String
    Private _dteDate As Date
    Private _blnValid As Boolean
    Private _intAnnee As Integer

    Public Event Supprime(ByRef sender As Object, ByRef e As System.EventArgs)

    Public Property Libelle() As String
        Get
            Return _strLibelle
        End Get
        Set(ByVal value As String)
            ' Keeps the field and the text box in step, so a getter read before any validation
            ' still returns the assigned text.
            _strLibelle = value
            txt_Libelle.BoxText = value
        End Set
    End Property

    Public Property [Date]() As Date
        Get
            Return _dteDate
        End Get
        Set(ByVal value As Date)
            _dteDate = value
            dte_Jour.BoxDate = value
        End Set
    End Property

    Public Property Annee() As Integer
        Get
            Return _intAnnee
        End Get
        Set(ByVal value As Integer)
            ' Bounds the picker to the whole calendar year, e.g. Annee = 2024 allows 1 January
            ' 2024 through 31 December 2024.
            _intAnnee = value
            dte_Jour.MinDate = New Date(_intAnnee, 1, 1)
            dte_Jour.MaxDate = New Date(_intAnnee, 12, 31)
        End Set
    End Property

    ''' <summary>
    ''' Reflects only the last Validate call; the Validated handlers below update the fields without
    ''' touching this flag.
    ''' </summary>
    Public ReadOnly Property Valid() As Boolean
        Get
            Return _blnValid
        End Get
    End Property

    Public Function Validate() As Boolean

        Dim intTmp As Integer
        Dim strErrMsg As String = String.Empty
        ' Reset first so that every early return leaves Valid False.
        _blnValid = False

        If Integer.TryParse(strErrMsg, intTmp) Then
            Return False
        End If

        If txt_Libelle.BoxText.Trim.Length = 0 Then
            Return False
        End If

        ' An empty picker means no date entered. 1 January of Annee, the picker's lower bound, is a
        ' date like any other.
        If dte_Jour.IsNullDate Then
            Return False
        End If

        ' Fields are overwritten only after every check has passed.
        _strLibelle = txt_Libelle.BoxText
        _dteDate = dte_Jour.BoxDate
        _blnValid = True

        Return True

    End Function

    Private Sub txt_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode > Keys.A AndAlso e.KeyCode <= Keys.Z Then
            Return
        End If

        If e.KeyCode > Keys.D0 AndAlso e.KeyCode <= Keys.D9 Then
            If e.Modifiers = Nothing Then
                Select Case e.KeyCode
                    Case Keys.D8, Keys.D6
                    Case Else
                        e.SuppressKeyPress = True
                        e.Handled = True
                End Select
            End If
            Return
        End If
        If e.KeyCode > Keys.NumPad0 AndAlso e.KeyCode <= Keys.NumPad9 Then
            Return
        End If
        If e.KeyCode = Keys.Subtract Then
            Return
        End If
        Select Case e.KeyCode
            Case Keys.Insert, Keys.Delete, Keys.Back
            Case Else
                e.SuppressKeyPress = True
                e.Handled = True
        End Select

    End Sub

    Private Sub btn_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Supprimer.Click
        RaiseEvent Supprime(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Syncs the stored date when focus leaves the picker, without re-running Validate.
    ''' </summary>
    Private Sub dte_Jour_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Jour.Validated
        _dteDate = dte_Jour.BoxDate
    End Sub

    Private Sub txt_Libelle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Libelle.Validated
        _strLibelle = txt_Libelle.BoxText
    End Sub
End Class
