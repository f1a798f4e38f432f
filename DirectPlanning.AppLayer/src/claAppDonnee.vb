Imports System.Globalization

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Lecture des données d'une tâche par clé de donnée (claStrDonnee / claZoneDonnee) : code,
    ''' libellé, numéro d'ordre, couleur ou donnée paramétrable de sa ressource, de son groupe, de
    ''' ses entités, de ses données techniques, de son opération, de son unité d'oeuvre, ou une
    ''' zone de la tâche elle-même ; et l'inverse : l'élément désigné par le nom d'un groupe du
    ''' Gantt.
    ''' </summary>
    Public Class claAppDonnee
        Inherits claAppRoot

#Region "Variables"

        Private _oBag As claBag
        Private _oPlanning As ClaAppPlanning
        ' Codes déjà retrouvés à partir d'un nom de groupe : "clé de zone|nom" -> code
        Private _dicCodes As New Dictionary(Of String, String)

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
            _oBag = p_oBag
            _oPlanning = p_oPlanning
        End Sub

        ''' <summary>
        ''' Oublie les codes retrouvés par libellé (après un changement des données).
        ''' </summary>
        Public Sub ResetListes()
            _dicCodes.Clear()
        End Sub

        ''' <summary>
        ''' Fenêtre fermée : les codes retrouvés par libellé sont oubliés.
        ''' </summary>
        Public Overrides Sub Dispose()
            _dicCodes.Clear()
            MyBase.Dispose()
        End Sub

#End Region

#Region "Données d'une tâche"

        ''' <summary>
        ''' Valeur affichable de la donnée p_strCle pour la tâche ("" si la tâche n'en a pas).
        ''' </summary>
        Public Function GetDonnee_ByCleDonnee(ByVal p_oTache As dsTache.TACHERow, ByVal p_strCle As String) As String
            If p_oTache Is Nothing OrElse p_oTache.RowState = DataRowState.Deleted OrElse String.IsNullOrEmpty(p_strCle) Then Return String.Empty

            ' Zone de la tâche elle-même : COLONNE_TACHE
            If p_strCle.EndsWith("_TACHE", StringComparison.OrdinalIgnoreCase) Then
                Dim l_strColonne As String = p_strCle.Substring(0, p_strCle.Length - "_TACHE".Length)
                If p_oTache.Table.Columns.Contains(l_strColonne) Then Return f_Texte(p_oTache(l_strColonne))
            End If

            Dim l_oZone As New claZoneDonnee(p_strCle)
            Select Case l_oZone.TypeDonnee
                Case "TACHE"
                    Select Case l_oZone.Prefixe
                        Case "ID" : Return p_oTache.ID_TACHE.ToString(CultureInfo.InvariantCulture)
                        Case "ID_ERP" : Return f_Texte(p_oTache("ID_TACHE_ERP"))
                        Case "LIB" : Return f_Texte(p_oTache("LIB_TACHE"))
                        Case "PARAM" : Return p_oTache.DONNEE_PARAM(l_oZone.NumParam)
                        Case "EXT" : Return f_Semaine(p_oTache, l_oZone.NumDonnee)
                    End Select
                    Return String.Empty
            End Select

            Dim l_oElement As DataRow = f_Element(p_oTache, l_oZone)
            If l_oElement Is Nothing Then
                ' Sans élément connu, le code de la tâche reste lisible
                If l_oZone.Prefixe = "COD" OrElse l_oZone.Prefixe.Length = 0 Then Return f_Code_Tache(p_oTache, l_oZone)
                Return String.Empty
            End If
            Return f_Zone_Element(l_oElement, l_oZone)
        End Function

        ''' <summary>
        ''' Couleur (ARGB en texte) de l'élément désigné par p_strCle pour la tâche ; "-99999999"
        ''' si la tâche n'a pas d'élément coloré.
        ''' </summary>
        Public Function GetCouleur_ByCleDonnee(ByVal p_oTache As dsTache.TACHERow, ByVal p_strCle As String) As String
            If p_oTache Is Nothing OrElse String.IsNullOrEmpty(p_strCle) Then Return CInt(eCouleurs.aucune).ToString(CultureInfo.InvariantCulture)
            Dim l_oElement As DataRow = f_Element(p_oTache, New claZoneDonnee(p_strCle))
            If l_oElement Is Nothing OrElse Not l_oElement.Table.Columns.Contains("COULEUR") OrElse IsDBNull(l_oElement("COULEUR")) Then Return CInt(eCouleurs.aucune).ToString(CultureInfo.InvariantCulture)
            Return CInt(l_oElement("COULEUR")).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Ligne de l'élément (ressource, groupe, entité...) que la tâche porte pour cette zone.
        ''' </summary>
        Private Function f_Element(ByVal p_oTache As dsTache.TACHERow, ByVal p_oZone As claZoneDonnee) As DataRow
            Dim l_strCode As String = f_Code_Tache(p_oTache, p_oZone)
            If l_strCode.Length = 0 Then Return Nothing
            Return f_Element_Par_Code(p_oZone, l_strCode)
        End Function

        ''' <summary>
        ''' Code de l'élément de la zone porté par la tâche.
        ''' </summary>
        Private Function f_Code_Tache(ByVal p_oTache As dsTache.TACHERow, ByVal p_oZone As claZoneDonnee) As String
            Select Case p_oZone.TypeDonnee
                Case "RESSOURCE" : Return f_Texte(p_oTache("COD_RESSOURCE"))
                Case "GROUPE_RESSOURCE" : Return f_Texte(p_oTache("COD_GROUPE_RESSOURCE"))
                Case "OPERATION", "ACTIVITE", "ACTIVITE_TACHE" : Return f_Texte(p_oTache("COD_ACTIVITE"))
                Case "ENTITE" : Return f_Colonne_Numerotee(p_oTache, "COD_ENTITE", p_oZone.NumDonnee)
                Case "ELEMENT_TECHNIQUE"
                    For Each l_oElement As dsTache.TACHE_ELEMENT_TECHNIQUERow In p_oTache.GetTACHE_ELEMENT_TECHNIQUERows
                        If l_oElement.RowState <> DataRowState.Deleted AndAlso l_oElement.NUM_ELEMENT_TECHNIQUE = p_oZone.NumDonnee Then Return f_Texte(l_oElement("COD_ELEMENT_TECHNIQUE"))
                    Next
                    Return f_Colonne_Numerotee(p_oTache, "COD_ELEMENT_TECHNIQUE", p_oZone.NumDonnee)
                Case "UNITE_OEUVRE"
                    Dim l_oRessource As dsRessource.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(f_Texte(p_oTache("COD_RESSOURCE")))
                    If l_oRessource Is Nothing Then Return String.Empty
                    Return f_Texte(l_oRessource("COD_UNITE_OEUVRE"))
            End Select
            Return String.Empty
        End Function

        ''' <summary>
        ''' Zone lue sur la ligne de l'élément : code, libellé, numéro d'ordre ou paramètre.
        ''' </summary>
        Private Function f_Zone_Element(ByVal p_oElement As DataRow, ByVal p_oZone As claZoneDonnee) As String
            Dim l_strSuffixe As String = f_Table_Element(p_oZone).Value
            Select Case p_oZone.Prefixe
                Case "LIB"
                    Return f_Texte(p_oElement("LIB_" & l_strSuffixe))
                Case "ORDRE"
                    If Not p_oElement.Table.Columns.Contains("ORDRE") OrElse IsDBNull(p_oElement("ORDRE")) Then Return String.Empty
                    Return CInt(p_oElement("ORDRE")).ToString("000000", CultureInfo.InvariantCulture)
                Case "PARAM"
                    Return f_Colonne_Numerotee(p_oElement, "DONNEE_PARAM", p_oZone.NumParam)
                Case Else
                    Return f_Texte(p_oElement("COD_" & l_strSuffixe))
            End Select
        End Function

#End Region

#Region "Eléments désignés par un nom de groupe"

        ''' <summary>
        ''' Code de l'élément désigné par le nom d'un groupe du Gantt. Le nom suit la zone de tri
        ''' de la projection : le code, le libellé (ou "libellé [code]") ou le numéro d'ordre
        ''' ("000001") de l'élément, suivi de " [*]" sur la ligne des tâches à planifier. Pour une
        ''' zone de libellé, un libellé inconnu ne donne aucun code ; sinon le nom reste le code.
        ''' </summary>
        Public Function GetCode_ByZone(ByVal p_oZone As claZoneDonnee, ByVal p_strNom As String) As String
            Dim l_strNom As String = If(p_strNom, String.Empty).Trim
            If l_strNom.EndsWith(" [*]", StringComparison.Ordinal) Then l_strNom = l_strNom.Substring(0, l_strNom.Length - 4).Trim
            If p_oZone Is Nothing Then Return l_strNom
            If p_oZone.Prefixe <> "LIB" AndAlso f_Element_Par_Code(p_oZone, l_strNom) IsNot Nothing Then Return l_strNom

            Dim l_intCrochet As Integer = l_strNom.LastIndexOf(" [", StringComparison.Ordinal)
            If l_intCrochet >= 0 AndAlso l_strNom.EndsWith("]", StringComparison.Ordinal) Then
                Return l_strNom.Substring(l_intCrochet + 2, l_strNom.Length - l_intCrochet - 3)
            End If

            Dim l_strCleCache As String = p_oZone.Key & "|" & l_strNom
            Dim l_strCode As String = Nothing
            If _dicCodes.TryGetValue(l_strCleCache, l_strCode) Then Return l_strCode
            l_strCode = String.Empty
            Dim l_oTable As KeyValuePair(Of DataTable, String) = f_Table_Element(p_oZone)
            If l_oTable.Key IsNot Nothing Then
                For Each l_oRow As DataRow In l_oTable.Key.Select("", "", DataViewRowState.CurrentRows)
                    If l_oRow.Table.Columns.Contains("NUM_" & l_oTable.Value) AndAlso CInt(l_oRow("NUM_" & l_oTable.Value)) <> p_oZone.NumDonnee Then Continue For
                    If f_Texte(l_oRow("LIB_" & l_oTable.Value)) = l_strNom OrElse (l_oRow.Table.Columns.Contains("ORDRE") AndAlso Not IsDBNull(l_oRow("ORDRE")) _
                       AndAlso CInt(l_oRow("ORDRE")).ToString("000000", CultureInfo.InvariantCulture) = l_strNom) Then
                        l_strCode = f_Texte(l_oRow("COD_" & l_oTable.Value))
                        Exit For
                    End If
                Next
            End If
            If l_strCode.Length = 0 AndAlso p_oZone.Prefixe <> "LIB" Then l_strCode = l_strNom
            _dicCodes(l_strCleCache) = l_strCode
            Return l_strCode
        End Function

        Public Function GetRessource_ByZone(ByVal p_oZone As claZoneDonnee, ByVal p_strNom As String) As dsRessource.RESSOURCERow
            Return _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(GetCode_ByZone(p_oZone, p_strNom))
        End Function

        Public Function GetGroupeRessource_ByZone(ByVal p_oZone As claZoneDonnee, ByVal p_strNom As String) As dsGroupeRessource.GROUPE_RESSOURCERow
            Return _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.FindByCOD_GROUPE_RESSOURCE(GetCode_ByZone(p_oZone, p_strNom))
        End Function

        Public Function GetEntite_ByZone(ByVal p_oZone As claZoneDonnee, ByVal p_strNom As String) As dsEntite.ENTITERow
            Return _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(p_oZone.NumDonnee, GetCode_ByZone(p_oZone, p_strNom))
        End Function

        Public Function GetElementTechnique_ByZone(ByVal p_oZone As claZoneDonnee, ByVal p_strNom As String) As dsElementTechnique.ELEMENT_TECHNIQUERow
            Return _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(p_oZone.NumDonnee, GetCode_ByZone(p_oZone, p_strNom))
        End Function

#End Region

#Region "Outils"

        ''' <summary>
        ''' Table de l'élément de la zone et suffixe de ses colonnes (COD_x, LIB_x, NUM_x).
        ''' </summary>
        Private Function f_Table_Element(ByVal p_oZone As claZoneDonnee) As KeyValuePair(Of DataTable, String)
            Select Case p_oZone.TypeDonnee
                Case "RESSOURCE" : Return New KeyValuePair(Of DataTable, String)(_oPlanning.dsRessource.RESSOURCE, "RESSOURCE")
                Case "GROUPE_RESSOURCE" : Return New KeyValuePair(Of DataTable, String)(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE, "GROUPE_RESSOURCE")
                Case "OPERATION", "ACTIVITE", "ACTIVITE_TACHE" : Return New KeyValuePair(Of DataTable, String)(_oPlanning.dsActivite.ACTIVITE, "ACTIVITE")
                Case "UNITE_OEUVRE" : Return New KeyValuePair(Of DataTable, String)(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE, "UNITE_OEUVRE")
                Case "ENTITE" : Return New KeyValuePair(Of DataTable, String)(_oPlanning.dsEntite.ENTITE, "ENTITE")
                Case "ELEMENT_TECHNIQUE" : Return New KeyValuePair(Of DataTable, String)(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE, "ELEMENT_TECHNIQUE")
            End Select
            Return New KeyValuePair(Of DataTable, String)(Nothing, String.Empty)
        End Function

        Private Function f_Element_Par_Code(ByVal p_oZone As claZoneDonnee, ByVal p_strCode As String) As DataRow
            Select Case p_oZone.TypeDonnee
                Case "ENTITE" : Return _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(p_oZone.NumDonnee, p_strCode)
                Case "ELEMENT_TECHNIQUE" : Return _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(p_oZone.NumDonnee, p_strCode)
            End Select
            Dim l_oTable As DataTable = f_Table_Element(p_oZone).Key
            If l_oTable Is Nothing Then Return Nothing
            Return l_oTable.Rows.Find(p_strCode)
        End Function

        ''' <summary>
        ''' Colonne NOM_n de la ligne, à défaut la colonne NOM ; "" si aucune.
        ''' </summary>
        Private Shared Function f_Colonne_Numerotee(ByVal p_oRow As DataRow, ByVal p_strNom As String, ByVal p_intNumero As Integer) As String
            If p_oRow.Table.Columns.Contains(p_strNom & "_" & p_intNumero.ToString) Then Return f_Texte(p_oRow(p_strNom & "_" & p_intNumero.ToString))
            If p_oRow.Table.Columns.Contains(p_strNom) Then Return f_Texte(p_oRow(p_strNom))
            Return String.Empty
        End Function

        ''' <summary>
        ''' Numéro de semaine ISO de la date n° p_intNumero de la tâche (1 début au plus tôt
        ''' réel, 2 fin au plus tard réelle, 3 début au plus tôt imposé, 4 fin au plus tard imposée).
        ''' </summary>
        Private Function f_Semaine(ByVal p_oTache As dsTache.TACHERow, ByVal p_intNumero As Integer) As String
            Dim l_tabColonnes() As String = {"DATE_DEBUT_PLUS_TOT_REELLE", "DATE_FIN_AU_PLUS_TARD_REELLE", "DATE_DEBUT_PLUS_TOT_SAISIE", "DATE_FIN_PLUS_TARD_SAISIE"}
            If p_intNumero < 1 OrElse p_intNumero > l_tabColonnes.Length Then Return String.Empty
            Dim l_oDate As Object = p_oTache(l_tabColonnes(p_intNumero - 1))
            If IsDBNull(l_oDate) Then Return String.Empty
            Return _oBag.GlobalInfo.Text_S_Semaine & DatePart(DateInterval.WeekOfYear, CDate(l_oDate), FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays).ToString
        End Function

        ''' <summary>
        ''' Texte d'une valeur : vide pour une valeur nulle, date et heure courtes pour une date.
        ''' </summary>
        Private Shared Function f_Texte(ByVal p_oValeur As Object) As String
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty
            If TypeOf p_oValeur Is Date Then Return CDate(p_oValeur).ToString("g")
            Return Convert.ToString(p_oValeur)
        End Function

#End Region

    End Class

End Namespace
