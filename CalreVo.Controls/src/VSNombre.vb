Imports System.Globalization

''' <summary>
''' Lecture et mise en forme des nombres saisis dans les boîtes numériques (VSTextBox,
''' VSUniteTextBox), dans la culture courante.
''' </summary>
Friend NotInheritable Class VSNombre

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Lit un nombre saisi : espaces et séparateur de milliers de la culture sont ignorés, le point
    ''' et la virgule valent séparateur décimal. Exemple (fr-FR) : "1 234.5" donne 1234,5.
    ''' </summary>
    Public Shared Function f_Lire(ByVal p_strTexte As String, ByRef p_decValeur As Decimal) As Boolean
        Dim w_Format As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
        Dim w_strTexte As String = p_strTexte.Replace(" ", "").Replace(ChrW(&HA0), "").Replace(ChrW(&H202F), "")
        If w_Format.NumberGroupSeparator.Trim.Length > 0 AndAlso w_Format.NumberGroupSeparator <> w_Format.NumberDecimalSeparator Then
            w_strTexte = w_strTexte.Replace(w_Format.NumberGroupSeparator, "")
        End If
        w_strTexte = w_strTexte.Replace(".", w_Format.NumberDecimalSeparator).Replace(",", w_Format.NumberDecimalSeparator)
        If w_strTexte.Length = 0 Then Return False
        Return Decimal.TryParse(w_strTexte, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, w_Format, p_decValeur)
    End Function

    ''' <summary>
    ''' Écrit une valeur arrondie à p_intDecimales décimales ("0", "0.00"...), avec séparateur de
    ''' milliers si p_blnMilliers.
    ''' </summary>
    Public Shared Function f_Formater(ByVal p_decValeur As Decimal, ByVal p_intDecimales As Integer, ByVal p_blnMilliers As Boolean) As String
        Dim w_strFormat As String = If(p_blnMilliers, "#,##0", "0")
        If p_intDecimales > 0 Then w_strFormat &= "." & New String("0"c, p_intDecimales)
        Return Math.Round(p_decValeur, p_intDecimales).ToString(w_strFormat, CultureInfo.CurrentCulture)
    End Function

End Class
