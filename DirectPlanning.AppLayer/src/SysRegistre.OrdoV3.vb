Imports System.Globalization
Imports DirectPlanning.VSOrdo3

Namespace DirectPlanning

    ''' <summary>
    ''' Jeux de coefficients (Cmax, Lmax, ETi, EUi) de l'ordonnancement V3, un jeu par ligne,
    ''' rangés par niveau de qualité de la recherche (sous-chapitre du niveau, clés COEFF_1,
    ''' COEFF_2... dans l'ordre de la liste).
    ''' </summary>
    Partial Public Class SysRegistre

#Region "Coefficients de l'ordonnancement V3"

        Private Const PREFIXE_CLE_COEFF As String = "COEFF_"
        Private Const SEPARATEUR_COEFF As Char = ";"c

        ' La liste de chaque niveau lu, la même à chaque lecture, et les valeurs d'où elle a été
        ' lue : la grille de la fenêtre experte, liée une fois, suit ainsi les jeux rangés depuis
        ' (valeurs par défaut...), et une ligne choisie dans la grille reste la sienne tant que
        ' les jeux n'ont pas changé.
        Private ReadOnly _dicCoeffOrdoV3 As New Dictionary(Of Integer, COL_COEFF_ORDO_V3)
        Private ReadOnly _dicValeursCoeffOrdoV3 As New Dictionary(Of Integer, String)

        ''' <summary>
        ''' Tous les jeux de coefficients du niveau de qualité p_intNiveau (1 à 5), dans l'ordre où
        ''' ils ont été rangés ; une liste vide si le niveau n'en a aucun. La liste du niveau est
        ''' relue quand ses jeux rangés ont changé, et après chaque Set_Tous_Coefficient_Ordo_V3.
        ''' </summary>
        Public Function Get_Tous_Coefficient_Ordo_V3(ByVal p_intNiveau As Integer) As COL_COEFF_ORDO_V3
            Dim l_colValeurs As New List(Of String)
            Dim l_intPosition As Integer = 1
            Do
                Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = f_Ligne(eChapitreSysRegistre.Ordonnancement, f_SousChapitre_Niveau(p_intNiveau), PREFIXE_CLE_COEFF & l_intPosition.ToString, False)
                If l_oLigne Is Nothing OrElse l_oLigne.IsVALEURNull Then Exit Do
                l_colValeurs.Add(l_oLigne.VALEUR)
                l_intPosition += 1
            Loop
            Dim l_oListe As COL_COEFF_ORDO_V3 = Nothing
            Dim l_strLues As String = Nothing
            Dim l_strValeurs As String = String.Join(vbLf, l_colValeurs)
            If _dicCoeffOrdoV3.TryGetValue(p_intNiveau, l_oListe) AndAlso _dicValeursCoeffOrdoV3.TryGetValue(p_intNiveau, l_strLues) AndAlso l_strLues = l_strValeurs Then Return l_oListe
            If l_oListe Is Nothing Then
                l_oListe = New COL_COEFF_ORDO_V3
                _dicCoeffOrdoV3.Add(p_intNiveau, l_oListe)
            End If
            _dicValeursCoeffOrdoV3(p_intNiveau) = l_strValeurs
            l_oListe.Clear()
            For l_intPosition = 1 To l_colValeurs.Count
                l_oListe.Add(f_Lire_Coefficient(l_colValeurs(l_intPosition - 1), l_intPosition))
            Next
            Return l_oListe
        End Function

        ''' <summary>
        ''' Remplace les jeux de coefficients du niveau p_intNiveau par ceux de p_oListe, dans son
        ''' ordre.
        ''' </summary>
        Public Sub Set_Tous_Coefficient_Ordo_V3(ByVal p_intNiveau As Integer, ByVal p_oListe As COL_COEFF_ORDO_V3)
            Dim l_eSousChapitre As eSousChapitreSysRegistre_Ordonnancement = f_SousChapitre_Niveau(p_intNiveau)
            ' Les jeux rangés au-delà de la nouvelle liste sont effacés.
            Dim l_intPosition As Integer = If(p_oListe Is Nothing, 0, p_oListe.Count) + 1
            While f_Ligne(eChapitreSysRegistre.Ordonnancement, l_eSousChapitre, PREFIXE_CLE_COEFF & l_intPosition.ToString, False) IsNot Nothing
                f_Set(eChapitreSysRegistre.Ordonnancement, l_eSousChapitre, PREFIXE_CLE_COEFF & l_intPosition.ToString, Nothing)
                l_intPosition += 1
            End While
            l_intPosition = 1
            For Each l_oCoeff As COEFF_ORDO_V3 In If(p_oListe, New COL_COEFF_ORDO_V3)
                f_Set(eChapitreSysRegistre.Ordonnancement, l_eSousChapitre, PREFIXE_CLE_COEFF & l_intPosition.ToString, f_Ecrire_Coefficient(l_oCoeff))
                l_intPosition += 1
            Next
            ' La liste gardée du niveau est relue (chaque jeu porte sa nouvelle position)
            _dicValeursCoeffOrdoV3.Remove(p_intNiveau)
            If _dicCoeffOrdoV3.ContainsKey(p_intNiveau) Then Get_Tous_Coefficient_Ordo_V3(p_intNiveau)
        End Sub

        ''' <summary>
        ''' Jeu de coefficients n° p_intPosition (à partir de 1) du niveau p_intNiveau, ou Nothing.
        ''' </summary>
        Public Function Get_Coefficient_Ordo_V3(ByVal p_intNiveau As Integer, ByVal p_intPosition As Integer) As COEFF_ORDO_V3
            Dim l_oLigne As dsSYS_REGISTRE.SYS_REGISTRERow = f_Ligne(eChapitreSysRegistre.Ordonnancement, f_SousChapitre_Niveau(p_intNiveau), PREFIXE_CLE_COEFF & p_intPosition.ToString, False)
            If l_oLigne Is Nothing OrElse l_oLigne.IsVALEURNull Then Return Nothing
            Return f_Lire_Coefficient(l_oLigne.VALEUR, p_intPosition)
        End Function

        ' Sous-chapitre du niveau de qualité 1 à 5 (les sous-chapitres Faible à TresEleve).
        Private Shared Function f_SousChapitre_Niveau(ByVal p_intNiveau As Integer) As eSousChapitreSysRegistre_Ordonnancement
            Return CType(p_intNiveau, eSousChapitreSysRegistre_Ordonnancement)
        End Function

        ' "ID_LIGNE;CMAX;LMAX;ETI;EUI" en texte invariant.
        Private Shared Function f_Ecrire_Coefficient(ByVal p_oCoeff As COEFF_ORDO_V3) As String
            Return String.Join(SEPARATEUR_COEFF, New String() { _
                Convert.ToString(p_oCoeff.ID_LIGNE, CultureInfo.InvariantCulture), _
                Convert.ToString(p_oCoeff.COEFF_CMAX, CultureInfo.InvariantCulture), _
                Convert.ToString(p_oCoeff.COEFF_LMAX, CultureInfo.InvariantCulture), _
                Convert.ToString(p_oCoeff.COEFF_ETI, CultureInfo.InvariantCulture), _
                Convert.ToString(p_oCoeff.COEFF_EUI, CultureInfo.InvariantCulture)})
        End Function

        ' Un jeu lu porte sa position dans la liste (à partir de 1) : c'est par elle que les
        ' fenêtres de l'ordonnancement le modifient ou le suppriment.
        Private Shared Function f_Lire_Coefficient(ByVal p_strValeur As String, ByVal p_intPosition As Integer) As COEFF_ORDO_V3
            Dim l_tab As String() = p_strValeur.Split(SEPARATEUR_COEFF)
            Dim l_oCoeff As New COEFF_ORDO_V3
            l_oCoeff.ID_LIGNE = p_intPosition
            l_oCoeff.COEFF_CMAX = Decimal.Parse(l_tab(1), NumberStyles.Float, CultureInfo.InvariantCulture)
            l_oCoeff.COEFF_LMAX = Decimal.Parse(l_tab(2), NumberStyles.Float, CultureInfo.InvariantCulture)
            l_oCoeff.COEFF_ETI = Decimal.Parse(l_tab(3), NumberStyles.Float, CultureInfo.InvariantCulture)
            l_oCoeff.COEFF_EUI = Decimal.Parse(l_tab(4), NumberStyles.Float, CultureInfo.InvariantCulture)
            Return l_oCoeff
        End Function

#End Region

    End Class

End Namespace
