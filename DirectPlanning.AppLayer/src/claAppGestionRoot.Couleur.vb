Imports CalreVo.Kernel
Imports CalreVo.Controls

Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Suite de claAppGestionRoot : couleurs des éléments d'une liste (colonne COULEUR de la
    ''' table) et code de l'élément dont l'enregistrement en création est la copie.
    ''' </summary>
    Partial Class claAppGestionRoot

#Region "Variables"

        ' Code de l'élément copié par le dernier Dupliquer
        Private _strCode_Dupliquer As String = String.Empty

#End Region

#Region "Duplication"

        ''' <summary>
        ''' Code (clé) de l'élément dont l'enregistrement en création est la copie.
        ''' </summary>
        Public ReadOnly Property Code_Dupliquer() As String
            Get
                Return _strCode_Dupliquer
            End Get
        End Property

        ''' <summary>
        ''' Note la clé de l'enregistrement chargé, qui va être copié (appelé par Dupliquer).
        ''' </summary>
        Private Sub f_Noter_Code_Dupliquer()
            Dim l_colCle As New List(Of String)
            For Each l_oColonne As DataColumn In Table.PrimaryKey
                l_colCle.Add(Convert.ToString(_oEnregistrement(l_oColonne)))
            Next
            _strCode_Dupliquer = String.Join(" ", l_colCle.ToArray)
        End Sub

#End Region

#Region "Couleurs"

        ''' <summary>
        ''' Filtre des éléments dont Action_Gestion_Couleur change la couleur (ceux que montre la
        ''' liste) ; par défaut tous.
        ''' </summary>
        Protected Overridable Function f_Filtre_Couleur() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Couleurs des éléments : couleur choisie dans le sélecteur pour l'élément chargé,
        ''' couleurs de la palette bien distinctes ou couleur par défaut pour tous les éléments du
        ''' filtre. False si la table n'a pas de couleur, en lecture seule, ou si Choisir n'a pas
        ''' d'élément chargé.
        ''' </summary>
        Public Function Action_Gestion_Couleur(ByVal p_eTypeAction As VSDBListeCouleur.eTypeActionCouleur) As Boolean
            Dim l_intColonne As Integer = Table.Columns.IndexOf("COULEUR")
            If l_intColonne < 0 OrElse _blnLecture_Seule Then Return False
            Dim l_oPalette As New claPalette

            Select Case p_eTypeAction
                Case VSDBListeCouleur.eTypeActionCouleur.Choisir
                    If _oEnregistrement Is Nothing Then
                        f_Message("Aucun élément n'est sélectionné.", MessageBoxIcon.Error)
                        Return False
                    End If
                    Dim l_Couleur As Color = Color.White
                    If Not IsDBNull(_oEnregistrement(l_intColonne)) Then l_Couleur = Color.FromArgb(Convert.ToInt32(_oEnregistrement(l_intColonne)))
                    Using l_oSelecteur As New frmColorPicker
                        l_oSelecteur.Formulaire_Configurer(l_oPalette, l_Couleur)
                        If l_oSelecteur.ShowDialog() = DialogResult.OK Then _oEnregistrement(l_intColonne) = l_oSelecteur.CouleurChoisie.ToArgb
                    End Using
                Case VSDBListeCouleur.eTypeActionCouleur.Aleatoire
                    For Each l_oRow As DataRow In Table.Select(f_Filtre_Couleur(), String.Empty, DataViewRowState.CurrentRows)
                        l_oRow(l_intColonne) = l_oPalette.GetCouleurEloignee.ARGB
                    Next
                Case VSDBListeCouleur.eTypeActionCouleur.Reinitialiser
                    For Each l_oRow As DataRow In Table.Select(f_Filtre_Couleur(), String.Empty, DataViewRowState.CurrentRows)
                        l_oRow(l_intColonne) = l_oPalette.CouleurDefaut.ARGB
                    Next
                Case Else
                    Return False
            End Select
            Return True
        End Function

#End Region

    End Class

End Namespace
