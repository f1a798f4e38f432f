Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des listes simples : une grille (gri_Liste) sur une vue (_dv_Liste), sa barre de filtre,
''' la barre d'outils Nouveau / Dupliquer / Modifier / Supprimer / Monter / Descendre, son menu
''' contextuel, la barre d'état et le bouton Fermer. La fenêtre se ferme sur OK quand une saisie
''' a été enregistrée pendant son ouverture (_SaisieEnregistree), sur Cancel sinon.
''' </summary>
Partial Public Class frmListeRoot

#Region "Déclarations"
    Protected _oBag As claBag
    Protected _oLocal As ClaLocalisation
    Protected _oPlanning As ClaAppPlanning
    Protected _ModeSaisie As eModeSaisie = eModeSaisie.Consultation
    ' Vue affichée par la grille ; la liste dérivée la construit dans Formulaire_Liste_Charger.
    Protected _dv_Liste As DataView
    ' Vrai une fois la liste configurée : les évènements de filtre arrivés avant sont ignorés.
    Protected _FormulaireCharge As Boolean = False
    ' Vrai dès qu'une saisie a été enregistrée depuis la liste.
    Protected _SaisieEnregistree As Boolean = False

    ' Nom de la colonne d'ordre des éléments (boutons Monter / Descendre)
    Private Const cst_COLONNE_ORDRE As String = "ORDRE"
#End Region

#Region "Constructeurs"
    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        Me.New()
        _oBag = p_oBag
        _oLocal = p_oBag.Local
        _oPlanning = p_oPlanning
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Index de la ligne courante de la grille dans la vue, -1 sans ligne courante.
    ''' </summary>
    Protected ReadOnly Property Ligne_Courante() As Integer
        Get
            If _dv_Liste Is Nothing OrElse _dv_Liste.Count = 0 Then Return -1
            If gri_Liste.CurrentRowIndex < 0 OrElse gri_Liste.CurrentRowIndex >= _dv_Liste.Count Then Return -1
            Return gri_Liste.CurrentRowIndex
        End Get
    End Property
#End Region

#Region "Formulaire"
    ''' <summary>
    ''' Mode de saisie de la liste : en consultation, les boutons qui modifient la liste sont
    ''' désactivés et Modifier ouvre les fiches en lecture.
    ''' </summary>
    Public Overridable Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        _ModeSaisie = p_Mode
        If _oLocal IsNot Nothing Then Formulaire_Localiser()
        f_Actualiser_Boutons()
        Return True
    End Function

    ''' <summary>
    ''' Textes de la barre d'outils, du menu contextuel et du bouton Fermer.
    ''' </summary>
    Protected Overridable Sub Formulaire_Localiser()
        If _oLocal Is Nothing Then Exit Sub
        ts_btn_Liste_Nouveau.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0606", "Nouveau")
        ts_btn_Liste_Dupliquer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1640", "Dupliquer")
        ts_btn_Liste_Modifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1401", "Modifier")
        ts_btn_Liste_Supprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1169", "Supprimer")
        ts_btn_Liste_Up.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Monter")
        ts_btn_Liste_Down.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Descendre")
        ts_pop_Liste_Nouveau.Text = ts_btn_Liste_Nouveau.Text
        ts_pop_Liste_Dupliquer.Text = ts_btn_Liste_Dupliquer.Text
        ts_pop_Liste_Modifier.Text = ts_btn_Liste_Modifier.Text
        ts_pop_Liste_Supprimer.Text = ts_btn_Liste_Supprimer.Text
        btn_Fermer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
    End Sub

    ''' <summary>
    ''' Lie la vue _dv_Liste à la grille et à sa barre de filtre.
    ''' </summary>
    Protected Overridable Sub Formulaire_Liste_Charger()
        If _dv_Liste Is Nothing Then Exit Sub
        gri_Liste.DataSource = _dv_Liste
        gri_Liste.DataMember = ""
        grf_Liste.DataGrid = gri_Liste
    End Sub

    ''' <summary>
    ''' Nombre d'éléments dans la barre d'état, puis grille redessinée.
    ''' </summary>
    Public Overridable Sub Formulaire_Raffraichir_Liste()
        f_Afficher_Nombre_Elements()
        gri_Liste.Refresh()
        f_Actualiser_Boutons()
    End Sub

    ''' <summary>
    ''' Nombre d'éléments de la vue dans la barre d'état.
    ''' </summary>
    Protected Sub f_Afficher_Nombre_Elements()
        Dim l_intNombre As Integer = 0

        If _oLocal Is Nothing Then Exit Sub
        If _dv_Liste IsNot Nothing Then l_intNombre = _dv_Liste.Count
        If l_intNombre > 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2792", "%1 éléments trouvés", l_intNombre.ToString("#,###"))
        ElseIf l_intNombre = 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2793", "1 élément trouvé")
        Else
            bar_Status_pan_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2794", "Aucun élément trouvé")
        End If
    End Sub

    ''' <summary>
    ''' Vrai quand la liste ne peut pas être modifiée : mode consultation ou planning en lecture.
    ''' </summary>
    Protected Function f_Liste_En_Consultation() As Boolean
        If _ModeSaisie = eModeSaisie.Consultation Then Return True
        If _oPlanning IsNot Nothing AndAlso _oPlanning.ModeSaisie = eModeSaisie.Consultation Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Active les boutons selon la ligne courante et le mode de la liste.
    ''' </summary>
    Protected Sub f_Actualiser_Boutons()
        Dim l_blnLigne As Boolean = (Ligne_Courante >= 0)
        Dim l_blnEcriture As Boolean = Not f_Liste_En_Consultation()
        Dim l_blnOrdre As Boolean = l_blnEcriture AndAlso l_blnLigne AndAlso _dv_Liste.Count > 1 _
                                    AndAlso _dv_Liste.Table.Columns.Contains(cst_COLONNE_ORDRE)

        ts_btn_Liste_Nouveau.Enabled = l_blnEcriture
        ts_pop_Liste_Nouveau.Enabled = l_blnEcriture
        ts_btn_Liste_Dupliquer.Enabled = l_blnEcriture AndAlso l_blnLigne
        ts_pop_Liste_Dupliquer.Enabled = l_blnEcriture AndAlso l_blnLigne
        ts_btn_Liste_Modifier.Enabled = l_blnLigne
        ts_pop_Liste_Modifier.Enabled = l_blnLigne
        ts_btn_Liste_Supprimer.Enabled = l_blnEcriture AndAlso l_blnLigne
        ts_pop_Liste_Supprimer.Enabled = l_blnEcriture AndAlso l_blnLigne
        ts_btn_Liste_Up.Enabled = l_blnOrdre
        ts_btn_Liste_Down.Enabled = l_blnOrdre
        ts_sep_Liste_Ordre.Visible = ts_btn_Liste_Up.Visible Or ts_btn_Liste_Down.Visible
    End Sub
#End Region

#Region "Actions"
    ''' <summary>
    ''' Ajoute une ligne à la table de la vue, puis l'ouvre en modification.
    ''' </summary>
    Protected Overridable Sub Action_Nouveau()
        If _dv_Liste Is Nothing Then Exit Sub
        Dim l_oRow As DataRowView = _dv_Liste.AddNew()
        If _dv_Liste.Table.Columns.Contains(cst_COLONNE_ORDRE) Then l_oRow(cst_COLONNE_ORDRE) = _dv_Liste.Count
        l_oRow.EndEdit()
        _SaisieEnregistree = True
        Formulaire_Raffraichir_Liste()
        f_Selectionner_Ligne(l_oRow.Row)
        Action_Modifier(False)
    End Sub

    ''' <summary>
    ''' Dupliquer : copie la ligne courante à la fin de la table. Modifier : passe la ligne
    ''' courante de la grille en édition.
    ''' </summary>
    Protected Overridable Sub Action_Modifier(ByVal p_Dupliquer As Boolean)
        Dim l_intLigne As Integer = Ligne_Courante
        If l_intLigne < 0 Then Exit Sub

        If p_Dupliquer Then
            Dim l_oSource As DataRow = _dv_Liste(l_intLigne).Row
            Dim l_oCopie As DataRow = l_oSource.Table.NewRow

            l_oCopie.ItemArray = l_oSource.ItemArray
            If l_oCopie.Table.Columns.Contains(cst_COLONNE_ORDRE) Then l_oCopie(cst_COLONNE_ORDRE) = _dv_Liste.Count + 1
            l_oSource.Table.Rows.Add(l_oCopie)
            _SaisieEnregistree = True
            Formulaire_Raffraichir_Liste()
        ElseIf Not f_Liste_En_Consultation() AndAlso gri_Liste.TableStyles.Count > 0 Then
            gri_Liste.ReadOnly = False
            gri_Liste.CurrentCell = New DataGridCell(l_intLigne, 0)
            gri_Liste.BeginEdit(gri_Liste.TableStyles(0).GridColumnStyles(0), l_intLigne)
        End If
    End Sub

    ''' <summary>
    ''' Supprime la ligne courante après confirmation.
    ''' </summary>
    Protected Overridable Sub Action_Supprimer()
        Dim l_intLigne As Integer = Ligne_Courante
        If l_intLigne < 0 Then Exit Sub

        If MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Voulez-vous supprimer l'élément sélectionné ?"), _
                           Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            _dv_Liste(l_intLigne).Delete()
            _SaisieEnregistree = True
            Formulaire_Raffraichir_Liste()
        End If
    End Sub

    ''' <summary>
    ''' Échange l'ordre de la ligne courante avec celui de sa voisine (p_intSens -1 : monter,
    ''' +1 : descendre). La vue est triée sur l'ordre, la ligne reste sélectionnée.
    ''' </summary>
    Protected Overridable Sub Action_Deplacer(ByVal p_intSens As Integer)
        Dim l_intLigne As Integer = Ligne_Courante
        Dim l_intVoisine As Integer = l_intLigne + p_intSens

        If l_intLigne < 0 OrElse l_intVoisine < 0 OrElse l_intVoisine >= _dv_Liste.Count Then Exit Sub
        If Not _dv_Liste.Table.Columns.Contains(cst_COLONNE_ORDRE) Then Exit Sub

        Dim l_oLigne As DataRow = _dv_Liste(l_intLigne).Row
        Dim l_oVoisine As DataRow = _dv_Liste(l_intVoisine).Row
        Dim l_oOrdre As Object = l_oLigne(cst_COLONNE_ORDRE)

        If l_oOrdre.Equals(l_oVoisine(cst_COLONNE_ORDRE)) Then
            ' Deux ordres égaux : la ligne prend l'ordre de sa position
            l_oLigne(cst_COLONNE_ORDRE) = l_intVoisine + 1
            l_oVoisine(cst_COLONNE_ORDRE) = l_intLigne + 1
        Else
            l_oLigne(cst_COLONNE_ORDRE) = l_oVoisine(cst_COLONNE_ORDRE)
            l_oVoisine(cst_COLONNE_ORDRE) = l_oOrdre
        End If
        _SaisieEnregistree = True

        ' La vue retriée, on resélectionne la ligne déplacée
        f_Selectionner_Ligne(l_oLigne)
        Grille_Selection_Changed()
    End Sub

    ''' <summary>
    ''' Rend courante et sélectionne dans la grille la ligne de la vue qui porte p_oRow.
    ''' </summary>
    Protected Sub f_Selectionner_Ligne(ByVal p_oRow As DataRow)
        For l_intIdx As Integer = 0 To _dv_Liste.Count - 1
            If _dv_Liste(l_intIdx).Row Is p_oRow Then
                gri_Liste.UnSelectAllRows()
                gri_Liste.CurrentRowIndex = l_intIdx
                gri_Liste.Select(l_intIdx)
                Exit For
            End If
        Next
    End Sub
#End Region

#Region "Grille"
    ''' <summary>
    ''' La ligne courante de la grille a changé.
    ''' </summary>
    Protected Overridable Sub Grille_Selection_Changed()
        f_Actualiser_Boutons()
    End Sub
#End Region

#Region "Evènements"
    Private Sub gri_Liste_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gri_Liste.CurrentCellChanged
        If _dv_Liste Is Nothing Then Exit Sub
        Grille_Selection_Changed()
    End Sub

    Private Sub ts_btn_Liste_Nouveau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Nouveau.Click, ts_pop_Liste_Nouveau.Click
        Action_Nouveau()
    End Sub

    Private Sub ts_btn_Liste_Dupliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Dupliquer.Click, ts_pop_Liste_Dupliquer.Click
        Action_Modifier(True)
    End Sub

    Private Sub ts_btn_Liste_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Modifier.Click, ts_pop_Liste_Modifier.Click
        Action_Modifier(False)
    End Sub

    Private Sub ts_btn_Liste_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Supprimer.Click, ts_pop_Liste_Supprimer.Click
        Action_Supprimer()
    End Sub

    Private Sub ts_btn_Liste_Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Up.Click
        Action_Deplacer(-1)
    End Sub

    Private Sub ts_btn_Liste_Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ts_btn_Liste_Down.Click
        Action_Deplacer(1)
    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        If _SaisieEnregistree Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Close()
    End Sub
#End Region

End Class
