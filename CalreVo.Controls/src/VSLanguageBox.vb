Imports System.Globalization

''' <summary>
''' Liste des langues du programme, chacune nommée dans sa propre langue ; la clé de chaque
''' élément (SelectedKey) est le code de la langue ("fr", "en").
''' </summary>
Public Class VSLanguageBox
    Inherits VSComboBox

    ''' <summary>
    ''' Codes des langues dans lesquelles le programme est traduit.
    ''' </summary>
    Private Shared ReadOnly _tabLangues() As String = {"fr", "en"}

    ''' <summary>
    ''' Remplit la liste et sélectionne la langue p_strLangue (si elle en fait partie).
    ''' </summary>
    Public Sub Fill(ByVal p_strLangue As String)
        Me.ClearKeys()
        For Each w_strCode As String In _tabLangues
            Dim w_strNom As String = New CultureInfo(w_strCode).NativeName
            Me.AddKey(Char.ToUpper(w_strNom(0)) & w_strNom.Substring(1), w_strCode)
        Next
        If p_strLangue IsNot Nothing Then Me.SelectedKey = p_strLangue.ToLowerInvariant
    End Sub

End Class
