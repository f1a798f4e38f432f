Imports System.Globalization

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Valeurs des zones paramétrables (entités, ressources, tâches, marqueurs) : elles sont
    ''' rangées en texte (DONNEE_PARAM_n), les dates au format "yyyy-MM-dd HH:mm" et les nombres
    ''' au format invariant, et relues dans la nature que le nom de leur type de zone désigne
    ''' (date, heure, entier, numérique, case à cocher ; texte sinon).
    ''' </summary>
    Public Class claDataZoneParametrable

#Region "Constantes"

        Private Const cst_FORMAT_DATE As String = "yyyy-MM-dd HH:mm"

#End Region

#Region "Lecture et conversion"

        ''' <summary>
        ''' Valeur typée d'une zone à partir de sa valeur rangée ; DBNull pour une valeur vide ou
        ''' illisible dans ce type.
        ''' </summary>
        Public Shared Function GetDataDefaut(ByVal p_eType As eNumTypeZone, ByVal p_strValeur As String) As Object
            Dim l_strValeur As String = If(p_strValeur, String.Empty).Trim
            If l_strValeur.Length = 0 Then Return DBNull.Value
            Select Case f_Nature(p_eType)
                Case TypeCode.DateTime
                    Dim l_dteValeur As Date
                    If Date.TryParseExact(l_strValeur, cst_FORMAT_DATE, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dteValeur) _
                       OrElse Date.TryParse(l_strValeur, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dteValeur) Then Return l_dteValeur
                    Return DBNull.Value
                Case TypeCode.Int32
                    Dim l_decValeur As Decimal
                    If Decimal.TryParse(l_strValeur, NumberStyles.Number, CultureInfo.InvariantCulture, l_decValeur) _
                       AndAlso l_decValeur = Decimal.Truncate(l_decValeur) AndAlso Math.Abs(l_decValeur) <= Integer.MaxValue Then Return CInt(l_decValeur)
                    Return DBNull.Value
                Case TypeCode.Decimal
                    Dim l_decValeur As Decimal
                    If Decimal.TryParse(l_strValeur, NumberStyles.Number, CultureInfo.InvariantCulture, l_decValeur) Then Return l_decValeur
                    Return DBNull.Value
                Case TypeCode.Boolean
                    Select Case l_strValeur.ToUpperInvariant
                        Case "1", "X", "O", "OUI", "Y", "YES", "TRUE", "VRAI" : Return True
                    End Select
                    Return False
            End Select
            Return p_strValeur
        End Function

        ''' <summary>
        ''' Valeur rangée d'une zone passée du type p_eAncien au type p_eNouveau : une valeur
        ''' illisible dans le nouveau type est effacée.
        ''' </summary>
        Friend Shared Function f_Convertir(ByVal p_eAncien As eNumTypeZone, ByVal p_eNouveau As eNumTypeZone, ByVal p_strValeur As String) As String
            Dim l_oValeur As Object = GetDataDefaut(p_eAncien, p_strValeur)
            If IsDBNull(l_oValeur) Then Return String.Empty
            Dim l_strTexte As String
            Select Case System.Type.GetTypeCode(l_oValeur.GetType)
                Case TypeCode.DateTime : l_strTexte = CDate(l_oValeur).ToString(cst_FORMAT_DATE, CultureInfo.InvariantCulture)
                Case TypeCode.Boolean : l_strTexte = If(CBool(l_oValeur), "1", "0")
                Case Else : l_strTexte = Convert.ToString(l_oValeur, CultureInfo.InvariantCulture)
            End Select
            If f_Nature(p_eNouveau) = TypeCode.String Then Return l_strTexte
            l_oValeur = GetDataDefaut(p_eNouveau, l_strTexte)
            If IsDBNull(l_oValeur) Then Return String.Empty
            Return l_strTexte
        End Function

        ''' <summary>
        ''' Nature des valeurs d'un type de zone, d'après son nom.
        ''' </summary>
        Private Shared Function f_Nature(ByVal p_eType As eNumTypeZone) As TypeCode
            Dim l_strType As String = p_eType.ToString.ToUpperInvariant
            If l_strType.Contains("DATE") OrElse l_strType.Contains("HEURE") Then Return TypeCode.DateTime
            If l_strType.Contains("ENTIER") Then Return TypeCode.Int32
            If l_strType.Contains("NUM") OrElse l_strType.Contains("DECIMAL") Then Return TypeCode.Decimal
            If l_strType.Contains("CASE") OrElse l_strType.Contains("BOOL") Then Return TypeCode.Boolean
            Return TypeCode.String
        End Function

#End Region

    End Class

End Namespace
