Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' Boîte de saisie d'un numéro de téléphone : chiffres, espaces, points, tirets, parenthèses et
''' un "+" initial. Son bouton droit ouvre le menu des indicatifs (titré Txt_Indicatifs) ; celui
''' choisi remplace l'indicatif en tête du numéro.
''' </summary>
Public Class VSPhoneTextBox
    Inherits VSTextBox

#Region "Déclarations"

    Private Shared ReadOnly _oRegexNumero As New Regex("^\+?[\d\s.\-()]*$")
    Private Shared ReadOnly _oRegexIndicatif As New Regex("^\s*\+\d+\s*")
    Private Shared ReadOnly _tabIndicatifs() As String = {"+33", "+32", "+41", "+352", "+49", "+34", "+39", "+44", "+1"}

    Private WithEvents _oMenuIndicatifs As New ContextMenuStrip

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.RbtnVisible = True
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _oMenuIndicatifs.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Titre du menu des indicatifs ; claWinMain le traduit au démarrage.
    ''' </summary>
    <Browsable(False)> Public Shared Property Txt_Indicatifs As String = "Indicatifs"

#End Region

#Region "Validation et indicatifs"

    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        If Not _oRegexNumero.IsMatch(p_Text.Trim) Then
            Me.f_Afficher_Message(Msg_IncorrectValue)
            Return False
        End If
        Me.BoxText = p_Text.Trim
        p_Value = Me.BoxText
        Return True
    End Function

    Protected Overrides Sub OnRightButtonClick(ByVal e As EventArgs)
        MyBase.OnRightButtonClick(e)
        If Me.ReadOnly Then Exit Sub
        _oMenuIndicatifs.Items.Clear()
        _oMenuIndicatifs.Items.Add(Txt_Indicatifs).Enabled = False
        _oMenuIndicatifs.Items.Add(New ToolStripSeparator)
        For Each w_strIndicatif As String In _tabIndicatifs
            _oMenuIndicatifs.Items.Add(w_strIndicatif).Tag = w_strIndicatif
        Next
        _oMenuIndicatifs.Show(Me, New Point(Me.TextBox1.Left, Me.TextBox1.Bottom))
    End Sub

    ''' <summary>
    ''' Exemple : "+33" sur "+44 20 7946" donne "+33 20 7946".
    ''' </summary>
    Private Sub _oMenuIndicatifs_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles _oMenuIndicatifs.ItemClicked
        If e.ClickedItem.Tag Is Nothing Then Exit Sub
        Me.TextBox1.Text = CStr(e.ClickedItem.Tag) & " " & _oRegexIndicatif.Replace(Me.BoxText, "").Trim
        Me.Validate()
    End Sub

#End Region

End Class
