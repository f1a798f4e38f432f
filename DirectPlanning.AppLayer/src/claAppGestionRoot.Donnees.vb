Imports CalreVo.Kernel
Imports CalreVo.Controls

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Outils communs des classes de gestion des données de base (ressources, sections,
    ''' opérations, éléments techniques, entités...) : contrôle du code et du libellé, usages d'un
    ''' élément, confirmation, report dans les tables recopiées d'autres datasets, valeurs vides
    ''' des zones d'une ligne.
    ''' </summary>
    Partial Public MustInherit Class claAppGestionRoot

#Region "Contrôles"

        ''' <summary>
        ''' Le code est saisi et, pour un nouvel élément, unique (erreur p_intErreurCode) ; le
        ''' libellé est saisi (erreur p_intErreurLibelle). Les colonnes sont celles de
        ''' l'enregistrement chargé.
        ''' </summary>
        Protected Function f_Controler_Code_Libelle(ByVal p_strColonneCode As String, ByVal p_strColonneLibelle As String, _
                                                    ByVal p_intErreurCode As Integer, ByVal p_intErreurLibelle As Integer, _
                                                    ByRef p_intErreur As Integer) As Boolean
            Dim l_strCode As String = f_Texte(Enregistrement(p_strColonneCode)).Trim
            If l_strCode.Length = 0 Then
                p_intErreur = p_intErreurCode
                f_Message("Le code doit être saisi.", MessageBoxIcon.Error)
                Return False
            End If
            If EstNouveau AndAlso f_Nombre_Lignes(Table, f_Filtre(p_strColonneCode, l_strCode)) > 0 Then
                p_intErreur = p_intErreurCode
                f_Message("Le code '" & l_strCode & "' existe déjà.", MessageBoxIcon.Error)
                Return False
            End If
            If p_strColonneLibelle.Length > 0 AndAlso f_Texte(Enregistrement(p_strColonneLibelle)).Trim.Length = 0 Then
                p_intErreur = p_intErreurLibelle
                f_Message("Le libellé doit être saisi.", MessageBoxIcon.Error)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Vrai si l'utilisateur accepte (Oui, ou OK quand aucune interface ne répond).
        ''' </summary>
        Protected Function f_Confirmer(ByVal p_strMessage As String) As Boolean
            Dim l_eRetour As DialogResult = f_Message(p_strMessage, MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2)
            Return l_eRetour = DialogResult.Yes OrElse l_eRetour = DialogResult.OK
        End Function

        ''' <summary>
        ''' Refuse la suppression (message) si p_intUsages lignes utilisent l'élément.
        ''' </summary>
        Protected Function f_Controler_Usage(ByVal p_intUsages As Integer, ByVal p_strQuoi As String) As Boolean
            If p_intUsages = 0 Then Return True
            f_Message("Suppression impossible : " & p_strQuoi & " (" & p_intUsages.ToString & ").", MessageBoxIcon.Exclamation)
            Return False
        End Function

#End Region

#Region "Chargement"

        ''' <summary>
        ''' Décharge l'élément ; avec p_blnAnnuler, ses changements sont d'abord abandonnés
        ''' (détail de tâche, configuration des entités).
        ''' </summary>
        Public Sub Decharger(ByVal p_blnAnnuler As Boolean)
            If p_blnAnnuler Then Annuler()
            Decharger()
        End Sub

#End Region

#Region "Lignes"

        ''' <summary>
        ''' Filtre "COLONNE = valeur" (valeur texte échappée, nombre tel quel).
        ''' </summary>
        Protected Shared Function f_Filtre(ByVal p_strColonne As String, ByVal p_oValeur As Object) As String
            If TypeOf p_oValeur Is String Then Return p_strColonne & " = " & SqlTools.PrepareString(CStr(p_oValeur))
            Return p_strColonne & " = " & Convert.ToString(p_oValeur, Globalization.CultureInfo.InvariantCulture)
        End Function

        Protected Shared Function f_Lignes(ByVal p_oTable As DataTable, ByVal p_strFiltre As String, Optional ByVal p_strTri As String = "") As DataRow()
            Return p_oTable.Select(p_strFiltre, p_strTri, DataViewRowState.CurrentRows)
        End Function

        Protected Shared Function f_Nombre_Lignes(ByVal p_oTable As DataTable, ByVal p_strFiltre As String) As Integer
            Return f_Lignes(p_oTable, p_strFiltre).Length
        End Function

        Protected Shared Sub f_Supprimer_Lignes(ByVal p_oTable As DataTable, ByVal p_strFiltre As String)
            For Each l_oLigne As DataRow In f_Lignes(p_oTable, p_strFiltre)
                l_oLigne.Delete()
            Next
        End Sub

        ''' <summary>
        ''' Reporte la ligne dans une table recopiée d'un autre dataset (mêmes colonnes, même
        ''' clé) : mise à jour de la ligne de même clé, ajoutée sinon.
        ''' </summary>
        Protected Shared Sub f_Reporter_Ligne(ByVal p_oSource As DataRow, ByVal p_oCible As DataTable)
            Dim l_tabCle(p_oCible.PrimaryKey.Length - 1) As Object
            For i As Integer = 0 To l_tabCle.Length - 1
                l_tabCle(i) = p_oSource(p_oCible.PrimaryKey(i).ColumnName)
            Next
            Dim l_oLigne As DataRow = p_oCible.Rows.Find(l_tabCle)
            Dim l_blnNouvelle As Boolean = l_oLigne Is Nothing
            If l_blnNouvelle Then l_oLigne = p_oCible.NewRow
            For Each l_oColonne As DataColumn In p_oCible.Columns
                If p_oSource.Table.Columns.Contains(l_oColonne.ColumnName) AndAlso l_oColonne.Expression.Length = 0 Then
                    l_oLigne(l_oColonne) = p_oSource(l_oColonne.ColumnName)
                End If
            Next
            If l_blnNouvelle Then p_oCible.Rows.Add(l_oLigne)
        End Sub

        ''' <summary>
        ''' Retire d'une table recopiée la ligne de clé p_tabCle.
        ''' </summary>
        Protected Shared Sub f_Retirer_Ligne(ByVal p_oCible As DataTable, ByVal ParamArray p_tabCle() As Object)
            Dim l_oLigne As DataRow = p_oCible.Rows.Find(p_tabCle)
            If l_oLigne IsNot Nothing Then l_oLigne.Delete()
        End Sub

        ''' <summary>
        ''' Prochain numéro d'ordre de la table (colonne ORDRE), parmi les lignes du filtre.
        ''' </summary>
        Protected Shared Function f_Ordre_Suivant(ByVal p_oTable As DataTable, Optional ByVal p_strFiltre As String = "") As Integer
            Dim l_intMax As Integer = 0
            For Each l_oLigne As DataRow In f_Lignes(p_oTable, p_strFiltre)
                If Not IsDBNull(l_oLigne("ORDRE")) AndAlso CInt(l_oLigne("ORDRE")) > l_intMax Then l_intMax = CInt(l_oLigne("ORDRE"))
            Next
            Return l_intMax + 1
        End Function

        ''' <summary>
        ''' Donne à chaque colonne nulle de la ligne une valeur vide de son type (texte vide, 0,
        ''' Faux), pour que les formulaires puissent lire toutes les zones.
        ''' </summary>
        Protected Shared Sub f_Initialiser_Valeurs(ByVal p_oRow As DataRow)
            For Each l_oColonne As DataColumn In p_oRow.Table.Columns
                If l_oColonne.Expression.Length > 0 OrElse l_oColonne.AutoIncrement OrElse Not IsDBNull(p_oRow(l_oColonne)) Then Continue For
                If l_oColonne.DataType Is GetType(String) Then
                    p_oRow(l_oColonne) = String.Empty
                ElseIf l_oColonne.DataType Is GetType(Boolean) Then
                    p_oRow(l_oColonne) = False
                ElseIf l_oColonne.DataType IsNot GetType(Date) Then
                    p_oRow(l_oColonne) = 0
                End If
            Next
        End Sub

        ''' <summary>
        ''' Comme f_Initialiser_Valeurs pour une ligne lue (p_oRow peut être Nothing) : ces valeurs
        ''' d'affichage ne comptent pas comme une modification d'une ligne inchangée.
        ''' </summary>
        Protected Shared Sub f_Normaliser(ByVal p_oRow As DataRow)
            If p_oRow Is Nothing OrElse p_oRow.RowState = DataRowState.Deleted Then Exit Sub
            Dim l_eEtat As DataRowState = p_oRow.RowState
            f_Initialiser_Valeurs(p_oRow)
            If l_eEtat = DataRowState.Unchanged AndAlso p_oRow.RowState = DataRowState.Modified Then p_oRow.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Ligne de la table de clé p_tabCle (Nothing si la clé est incomplète ou inconnue).
        ''' </summary>
        Protected Function f_Trouver(ByVal p_tabCle() As Object) As DataRow
            If p_tabCle Is Nothing OrElse p_tabCle.Length <> Table.PrimaryKey.Length Then Return Nothing
            Return Table.Rows.Find(p_tabCle)
        End Function

        ''' <summary>
        ''' Couleur d'un nouvel élément : la couleur libre suivante si l'attribution automatique
        ''' des couleurs est active pour ce type d'élément dans le registre (p_intIndex : rang
        ''' dans un tableau de drapeaux, -1 pour un drapeau unique), blanc sinon.
        ''' </summary>
        Protected Function f_Couleur_Nouvelle(ByVal p_eCle As SysRegistre.eCleSysRegistre_AttibutionCouleur, Optional ByVal p_intIndex As Integer = -1) As Integer
            Dim l_oValeur As Object = _oPlanning.SysRegistre.Get_Valeur_Registre(SysRegistre.eChapitreSysRegistre.PARAMETRE_SYSTEME, _
                                                                                 SysRegistre.eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, p_eCle)
            Dim l_blnAuto As Boolean
            If TypeOf l_oValeur Is Boolean() Then
                Dim l_tab() As Boolean = CType(l_oValeur, Boolean())
                l_blnAuto = p_intIndex >= 0 AndAlso p_intIndex < l_tab.Length AndAlso l_tab(p_intIndex)
            Else
                l_blnAuto = l_oValeur IsNot Nothing AndAlso Convert.ToBoolean(l_oValeur)
            End If
            If l_blnAuto Then Return Get_Couleur_Suivante().ToArgb
            Return Color.White.ToArgb
        End Function

        ''' <summary>
        ''' Charge l'élément de clé p_tabCle, sauf s'il est déjà l'enregistrement chargé (pour
        ''' dupliquer un élément désigné par sa clé).
        ''' </summary>
        Protected Function f_Charger_Cle(ByVal p_tabCle() As Object) As Boolean
            If Enregistrement IsNot Nothing AndAlso Not EstNouveau AndAlso Enregistrement.RowState <> DataRowState.Deleted Then
                Dim l_blnMeme As Boolean = p_tabCle.Length = Table.PrimaryKey.Length
                For i As Integer = 0 To Math.Min(p_tabCle.Length, Table.PrimaryKey.Length) - 1
                    If f_Texte(Enregistrement(Table.PrimaryKey(i))) <> f_Texte(p_tabCle(i)) Then l_blnMeme = False
                Next
                If l_blnMeme Then Return True
            End If
            Return Charger(p_tabCle)
        End Function

        ''' <summary>
        ''' Action_Gestion_Couleur pour une liste : les listes gardent leur classe de gestion en
        ''' lecture seule hors des suppressions, les couleurs de leurs éléments se changent quand
        ''' même.
        ''' </summary>
        Protected Function f_Gestion_Couleur_Liste(ByVal p_eTypeAction As VSDBListeCouleur.eTypeActionCouleur) As Boolean
            Dim l_blnLectureSeule As Boolean = _blnLecture_Seule
            _blnLecture_Seule = False
            Try
                Return Action_Gestion_Couleur(p_eTypeAction)
            Finally
                _blnLecture_Seule = l_blnLectureSeule
            End Try
        End Function

        Protected Shared Function f_Entier(ByVal p_oValeur As Object) As Integer
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return 0
            Return Convert.ToInt32(p_oValeur)
        End Function

        Protected Shared Function f_Texte(ByVal p_oValeur As Object) As String
            If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty
            Return Convert.ToString(p_oValeur)
        End Function

#End Region

    End Class

End Namespace
