#Region "Imports"
Imports System.Drawing
Imports System.Data

Imports CalreVo.Kernel
Imports CalreVo.Kernel.DatasetTools
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel.ClaStrDonnee
Imports CalreVo.Kernel.SqlTools
Imports CalreVo.Kernel.ClaCheckFormat
Imports System.Text.RegularExpressions
#End Region

''' <summary>
''' Dialog that edits, per machine and technical element, a fixed changeover time and a from/to
''' matrix of durations in minutes. Changes go straight into the planning datasets held by
''' _oPlanning. _batch is a reentrancy guard: while it is True, the event handlers return at once.
''' </summary>
Public Class frmTempsTransition
#Region "Declarations"
        Private _listeElementTechnique As ArrayList 'liste des éléments techniques disponible pour une ressource
        Private _selectedRessource As dsRessource.RESSOURCERow
        Private _selectedConfigElement As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
        Private _batch As Boolean
        Private _tabElement As dsElementTechnique.ELEMENT_TECHNIQUERow() 'tableau des elements techniques associés au type machine
        Private _strCodeRessource As String
        Private _blnModification As Boolean 'saisie possible ou non 
        Private _intElementTechniqueCourant As Integer 'stock l'element en cours pour multi selection des ressources
        Protected _oBag As claBag
        Protected _oLocal As CalreVo.Kernel.ClaLocalisation
        Protected _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning

#End Region

#Region "Constructeurs"


    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()


    End Sub


    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)


        'en mode batch
        _batch = True

        _oBag = p_oBag
        _oLocal = p_oBag.Local
        _oPlanning = p_oPlanning

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
        Formulaire_Localiser()
        _blnModification = True


    End Sub


#End Region

#Region "Chargements données & configurations"


    Protected Sub Formulaire_Localiser()
        Me.Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#1056", "Saisie des temps de transition")
        'onglet déplacement centrés
        chk_activerFixe.Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2721", "Pour tout changement sur cet élément technique, imposer un temps de transition de :")
        chk_activerMatrice.Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2722", "Activer la matrice donnant précisément la valeur du temps de transition lorsque l'élément technique passe d'une valeur (en ligne) à une autre (en colonne).")
        btn_terminer.Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#1058", "Terminer")
        btn_copier.Text = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#1057", "Copier vers") & "" & "" & ChrW(8230)
        'top  form
        lbl_Ressource.Text = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#1541", "Machines")
        lbl_Elements_Tech.Text = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#1430", "Elément technique")
        lbl_Titre.Text = _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#2723", "Lorsque deux tâches successives sur une même machine subissent un changement sur un élément technique, il est possible d'imposer un temps de transition entre ces deux tâches (montage, démontage, lavage, etc). Veuillez sélectionner une machine puis un élément technique, et pour ce couple, définissez la méthode de calcul du temps de transition.")
    End Sub

    Private Function Formulaire_Initialiser() As Boolean
        _selectedConfigElement = Nothing
        _selectedRessource = Nothing
        Return True
    End Function

    Public Function Formulaire_Configurer(Optional ByVal p_strCodeRessource As String = "") As Boolean

        _strCodeRessource = p_strCodeRessource

        ' With the transition-time mode off in the registry, both lists are disabled and nothing
        ' can be selected.
        If _oPlanning.SysRegistre.Mode_Temps_Transition Then
            Me.trv_ressource.Enabled = True
            Me.lst_elementTechnique.Enabled = True
        Else
            Me.trv_ressource.Enabled = False
            Me.lst_elementTechnique.Enabled = False
        End If

        f_chargerRessources()
        f_chargerElementTechnique()

        'modif 2584 si l'utilisateur n'a pas les droits alors en lecture seule
        If Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Saisie_Donnees_Techniques) _
       Or _oPlanning.ModeSaisie = eModeSaisie.Consultation _
       Or _oPlanning.Utilisateur_Courant.Niveau_Acces = DirectPlanning.eNiveauAccesUtilisateur.LectureSeule Then

            _blnModification = False

            'MODIF traitement effectué lorsque l'utilisateur n'a pas les 
            'droits, en lecture seule, pas de bouton copier donc pas de cas 
            'ou en rentre pas dedans et is transition actif non appellée

            btn_copier.Enabled = False
            txt_TempsFixe.ReadOnly = True
            'ensuite, le focus entering est appelé 
            'pour faire le verif sur les checks boxs des options et tt ca
        End If

        ' From here on the handlers react to user actions. When built through the two-argument
        ' constructor, the tree selection made while loading did not run AfterSelect.
        _batch = False
        If _strCodeRessource <> "" AndAlso _selectedRessource Is Nothing AndAlso Me.trv_ressource.SelectedNode IsNot Nothing Then
            trv_ressource_AfterSelect(Me.trv_ressource, New TreeViewEventArgs(Me.trv_ressource.SelectedNode))
        End If

        Return True
    End Function

    Private Sub f_chargerRessources()

        Dim noeudGroupeRessouce As TreeNode
        Dim noeudRessource As TreeNode
        Dim noeudParent As TreeNode
        Dim rowGroupe As dsGroupeRessource.GROUPE_RESSOURCERow
        Dim rowRessource As dsRessource.RESSOURCERow
        Dim selNode As TreeNode = Nothing
        Dim selNodeRessource As TreeNode = Nothing
        Dim strFilter As String  'filtre d'affichage
        Dim strSort As String  'ordre d'affichage
        Dim tabGroupes() As dsGroupeRessource.GROUPE_RESSOURCERow
        Dim tabRessources() As dsRessource.RESSOURCERow


        strSort = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.ORDREColumn.ColumnName & " ASC"


        tabGroupes = DirectCast(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.Select("", strSort, DataViewRowState.CurrentRows), dsGroupeRessource.GROUPE_RESSOURCERow())
        trv_ressource.BeginUpdate()
        trv_ressource.Nodes.Clear()

        For Each rowGroupe In tabGroupes

            noeudGroupeRessouce = New TreeNode
            noeudGroupeRessouce.Text = rowGroupe.LIB_GROUPE_RESSOURCE

            trv_ressource.Nodes.Add(noeudGroupeRessouce)

            noeudParent = noeudGroupeRessouce
            ' Group nodes carry no Tag. Selecting one sets _selectedRessource to Nothing and
            ' empties the element list.
            noeudGroupeRessouce.Tag = Nothing
            noeudGroupeRessouce.Expand()
            If selNode Is Nothing Then selNode = noeudGroupeRessouce

            strFilter = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & _
                                    " = " & PrepareString(rowGroupe.COD_GROUPE_RESSOURCE)

            strSort = _oPlanning.dsRessource.RESSOURCE.ORDREColumn.ColumnName & " ASC"

            tabRessources = DirectCast(_oPlanning.dsRessource.RESSOURCE.Select(strFilter, strSort, DataViewRowState.CurrentRows), dsRessource.RESSOURCERow())

            For Each rowRessource In tabRessources

                noeudRessource = New TreeNode
                noeudRessource.Text = rowRessource.LIB_RESSOURCE
                noeudRessource.Tag = rowRessource
                noeudParent.Nodes.Add(noeudRessource)

                'PTZ 2704 selection de la ressource dans le cas ou on vient d'un autre module
                'la variable de code ressourceest remplie avant le chargement des données.
                If _strCodeRessource <> "" Then

                    If _strCodeRessource = rowRessource.COD_RESSOURCE Then

                        selNodeRessource = noeudRessource

                    End If

                End If

            Next

        Next
        ' The first group is selected first. The machine whose code was passed in then replaces
        ' it, once EndUpdate has run.
        Me.trv_ressource.SelectedNode = selNode
        Me.trv_ressource.EndUpdate()
        If selNodeRessource IsNot Nothing Then

            Me.trv_ressource.SelectedNode = selNodeRessource

        End If

    End Sub
    Private Sub f_chargerElementTechnique()
        Dim oRowElement As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
        Dim oGestionRessource As New claAppGestionRessource(_oBag, _oPlanning)

        Dim appConfig As New claAppGestionConfigElementTechnique(_oBag, _oPlanning)
        appConfig.Lecture_Seule = True


        _listeElementTechnique = New ArrayList
        Me.lst_elementTechnique.DataSource = Nothing
        Dim [lib] As claStrDonnee

        If Not _selectedRessource Is Nothing Then

            If oGestionRessource.Charger(_selectedRessource.COD_RESSOURCE) Then

                If DatasetTools.GetRowCount(_oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE) > 0 Then

                    ' Only active elements that also have an entry in CONFIG_ELEMENT_TECHNIQUE are
                    ' listed.
                    For Each oRowElement In oGestionRessource.Elements_Techniques_Actifs()
                        If appConfig.ContientElementTechnique(oRowElement.NUM_ELEMENT_TECHNIQUE) _
                            AndAlso oRowElement.RowState <> DataRowState.Deleted Then
                            'Le 04/03/2010 Normalement on ne doit plus avoir à tester RowState <> DataRowState.Deleted
                            'Le 26/02/2012 Ticket 3512: On garde quand même le test pour éviter un autre problème potentiel sur les caractéristiques
                            [lib] = New claStrDonnee("ELEMENT_TECHNIQUE", oRowElement.NUM_ELEMENT_TECHNIQUE, oRowElement.LABEL_ELEMENT_TECHNIQUE)
                            _listeElementTechnique.Add([lib])

                        End If

                    Next
                End If
                ' With no element, the list stays unbound and empty.
                If _listeElementTechnique.Count > 0 Then
                    Me.lst_elementTechnique.DataSource = _listeElementTechnique
                    Me.lst_elementTechnique.DisplayMember = claStrDonnee.DisplayMember
                    Me.lst_elementTechnique.ValueMember = "NumDonnee"
                End If

            End If
            ' Nothing is preselected, so the matrix stays empty until the user or AfterSelect
            ' picks an element.
            lst_elementTechnique.SelectedIndex = -1

        End If


    End Sub

#End Region

    Private Sub chk_modeSSD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _batch Then Exit Sub
        _batch = True
        f_remplirMatrice()
        _batch = False
    End Sub
#Region "Contrôles de saisie"
    Private Sub chk_activerMatrice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_activerMatrice.CheckedChanged
        If _batch Then Exit Sub
        _batch = True
        f_changerActivationTransition(Me.chk_activerMatrice.Checked)
        f_remplirMatrice()
        _batch = False
    End Sub


    Private Sub chk_activerFixe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_activerFixe.CheckedChanged
        If _batch Then Exit Sub
        _batch = True

        If chk_activerFixe.Checked Then
            txt_TempsFixe.ReadOnly = False
        Else
            txt_TempsFixe.ReadOnly = True
            txt_TempsFixe.Valeur = 0
        End If

        ' Only the flag changes. DUREE_TRANSITION_FIXE keeps its last value, although the box is
        ' shown as 0.
        f_changerActivationTempsFixe(chk_activerFixe.Checked)
        _batch = False
    End Sub
    Private Sub lst_elementTechnique_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_elementTechnique.SelectedIndexChanged
        If _batch Then Exit Sub
        _batch = True

        If lst_elementTechnique.SelectedIndex >= 0 Then
            _selectedConfigElement = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(CShort(lst_elementTechnique.SelectedValue))
        Else
            _selectedConfigElement = Nothing
        End If

        ' Reset before refreshing, because f_raffraichirTempsFixe does nothing while _batch is
        ' True.
        _batch = False
        f_raffraichirMatrice()
        f_raffraichirTempsFixe()
    End Sub

    Private Sub trv_ressource_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trv_ressource.AfterSelect
        If _batch Then Exit Sub
        _batch = True

        ' The current element number is kept, so the same element stays selected when another
        ' machine is chosen.
        If Not _selectedConfigElement Is Nothing Then _intElementTechniqueCourant = _selectedConfigElement.NUM_ELEMENT_TECHNIQUE

        _selectedConfigElement = Nothing
        _selectedRessource = DirectCast(e.Node.Tag, dsRessource.RESSOURCERow)
        f_chargerElementTechnique()

        If _intElementTechniqueCourant > 0 Then
            Me.lst_elementTechnique.SelectedValue = _intElementTechniqueCourant
            _selectedConfigElement = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(CShort(lst_elementTechnique.SelectedValue))
        End If

        ' As in the element handler, the guard must be cleared before the refresh calls.
        _batch = False
        f_raffraichirMatrice()
        f_raffraichirTempsFixe()
    End Sub

#End Region


    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' KeyPreview is set on the form, so Escape closes it from any child control.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

#Region "Bouton de validation"
    Private Sub btn_terminer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_terminer.Click
        Me.Close()
    End Sub

    Private Sub btn_copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_copier.Click
        Dim frm As New frmPopUpRessource(_oBag, _oPlanning)
        ' Copying needs both a machine and an element. Otherwise the popup is created and disposed
        ' without being shown.
        If Not _selectedRessource Is Nothing AndAlso Not _selectedConfigElement Is Nothing Then
            frm.ressourceOrigine = _selectedRessource
            frm.elementOrigine = _selectedConfigElement
            frm.Formulaire_Configurer()
            Try
                frm.ShowDialog(Me)
            Catch ex As Exception

                ' Errors raised by the copy dialog are shown and then dropped.
                MessageBox.Show(Me, _oBag.Local.GetText(CInt(My.Resources.Resources.ID_RES), "_#2724", "Une erreur est survenue lors du traitement, aucune modification n'a été effectuée : %1 détail ( %2 ) ", Environment.NewLine, ex.Message), Me.Text)

            End Try

        End If
        frm.Dispose()
        frm = Nothing
    End Sub
#End Region

#Region "Gestion des liens à la base"

#Region "Gestion de la matrice"

    Private Sub f_changerActivationTransition(ByVal p_actif As Boolean)
        ' 1 when activated, 0 otherwise, written to the flag column.
        Dim iFlagActif As Short = IIf(p_actif, 1, 0)
        Dim rowTransition As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow

        If _selectedRessource Is Nothing Or _selectedConfigElement Is Nothing Or Not _blnModification Then Exit Sub

        rowTransition = _selectedRessource.GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE)

        ' First activation for this pair creates the RESSOURCE_ELEMENT_TECHNIQUE row. Fixed time
        ' is off with duration 0 and the element is visible.
        If rowTransition Is Nothing Then
            rowTransition = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.NewRESSOURCE_ELEMENT_TECHNIQUERow
            rowTransition.FLAG_ACTIVE_DUREE_TRANSITION_FIXE = False
            rowTransition.FLAG_ACTIVE_MATRICE_TRANSITION = iFlagActif
            rowTransition.FLAG_ELEMENT_TECHNIQUE_VISIBLE = True
            rowTransition.COD_RESSOURCE = _selectedRessource.COD_RESSOURCE
            rowTransition.DUREE_TRANSITION_FIXE = 0
            rowTransition.NUM_ELEMENT_TECHNIQUE = _selectedConfigElement.NUM_ELEMENT_TECHNIQUE
            _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.AddRESSOURCE_ELEMENT_TECHNIQUERow(rowTransition)
        Else
            rowTransition.FLAG_ACTIVE_MATRICE_TRANSITION = iFlagActif
        End If
    End Sub

    Private Sub f_raffraichirMatrice()
        If Not _selectedRessource Is Nothing AndAlso Not _selectedConfigElement Is Nothing AndAlso _
           _blnModification Then
            Me.chk_activerMatrice.Enabled = True
            Me.chk_activerFixe.Enabled = True
            ' Setting Checked here raises CheckedChanged with _batch off, so the handler writes
            ' the same state back through f_changerActivationTransition.
            Me.chk_activerMatrice.Checked = f_isTransitionActive()
            btn_copier.Enabled = True
        Else
            Me.chk_activerMatrice.Enabled = False
            Me.chk_activerMatrice.Checked = f_isTransitionActive()
            Me.chk_activerFixe.Enabled = False
            btn_copier.Enabled = False

        End If

        'réinitialise les cellules
        f_remplirMatrice()
    End Sub

    Private Function f_isTransitionActive() As Boolean
        If _selectedConfigElement Is Nothing OrElse _selectedRessource Is Nothing Then
            Return False
        End If

        Dim rowTransition As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow
        rowTransition = _selectedRessource.GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE)

        If rowTransition Is Nothing Then
            Return False
        Else
            Return rowTransition.FLAG_ACTIVE_MATRICE_TRANSITION
        End If
    End Function
    Private Sub f_remplirMatrice()

        Dim j, iCpt As Integer
        Dim strTmp As String
        Dim strSort As String
        Dim strTab() As String
        Dim matriceRow As dsMatriceTransition.MATRICE_TRANSITIONRow
        Dim strDuree As String
        Dim intLargeurMax As Integer

        'en mode batch.
        Dim arrColonne() As DataGridViewColumn
        Dim ressource As String
        Dim element As Short
        Dim tailleLabel As Drawing.SizeF


        ' The pending edit is discarded, not committed, before the columns it belongs to are
        ' removed.
        gri_matrice.CancelEdit()
        gri_matrice.DataSource = Nothing
        gri_matrice.Rows.Clear()
        gri_matrice.Columns.Clear()
        Application.DoEvents()

        If f_isTransitionActive() Then
            'si la configuration est activée

            'récup de la matrice actuellement associée 
            strTmp = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.NUM_ELEMENT_TECHNIQUEColumn.ColumnName _
                     & " = " & _selectedConfigElement.NUM_ELEMENT_TECHNIQUE


            strTmp = strTmp & " AND "

            strTmp = strTmp & _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.COD_RESSOURCEColumn.ColumnName _
                     & " = " & PrepareString(_selectedRessource.COD_RESSOURCE)

            Dim matriceTab() As dsMatriceTransition.MATRICE_TRANSITIONRow = CType( _
                                                        _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Select( _
                                                         strTmp), dsMatriceTransition.MATRICE_TRANSITIONRow())

            'on recupere la liste des elements concernés 
            strTmp = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & _
                     _selectedConfigElement.NUM_ELEMENT_TECHNIQUE.ToString

            strSort = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.LIB_ELEMENT_TECHNIQUEColumn.ColumnName & " ASC"
            ' The grid indexes map one-to-one to this array, sorted by label. CellValidating finds
            ' the from/to values through _tabElement(row) and _tabElement(column), so the order
            ' must not change while the grid is shown.
            _tabElement = CType(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.Select(strTmp, strSort), dsElementTechnique.ELEMENT_TECHNIQUERow())

            iCpt = _tabElement.Length

            ressource = _selectedRessource.COD_RESSOURCE
            element = _selectedConfigElement.NUM_ELEMENT_TECHNIQUE

            ReDim arrColonne(iCpt)
            gri_matrice.ColumnCount = iCpt
            For j = 0 To iCpt - 1

                'pour chaque element technique on cree une colonne et une ligne
                gri_matrice.Columns(j).SortMode = DataGridViewColumnSortMode.NotSortable
                gri_matrice.Columns(j).HeaderText = _tabElement(j).LIB_ELEMENT_TECHNIQUE

                'gestion de la largeur colonne
                Using g As Graphics = Me.CreateGraphics()
                    tailleLabel = g.MeasureString(_tabElement(j).LIB_ELEMENT_TECHNIQUE, Me.gri_matrice.Font)
                End Using
                ' Column width is the label width plus 10, kept between 60 and 250. Example: a
                ' 120-pixel label gives 130, a 40-pixel label gives 60.
                If tailleLabel.Width > 60 Then
                    Me.gri_matrice.Columns(j).Width = Math.Min(tailleLabel.Width + 10, 250)
                Else
                    Me.gri_matrice.Columns(j).Width = 60
                End If
                If intLargeurMax < tailleLabel.Width Then intLargeurMax = Math.Min(tailleLabel.Width, 250)

                Me.gri_matrice.Columns(j).ValueType = System.Type.GetType("System.String")
                gri_matrice.Columns(j).ReadOnly = False

            Next

            For j = 0 To iCpt - 1
                ReDim strTab(iCpt)

                ' The upper bound iCpt - 1 is evaluated once, before the loop starts, so iCpt can
                ' serve as the inner counter. On exit it equals the column count again, and the
                ' loop at 872 and the next outer pass both depend on that.
                For iCpt = 0 To iCpt - 1
                    matriceRow = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE_PRECCOD_ELEMENT_TECHNIQUE_SUIV(ressource, element, _tabElement(j).COD_ELEMENT_TECHNIQUE, _tabElement(iCpt).COD_ELEMENT_TECHNIQUE)

                    If matriceRow Is Nothing Then
                        strTab(iCpt) = String.Empty
                    Else
                        ' The stored duration is in minutes. Passing it through Controle_Format
                        ' shows it as h:mm, for example 90 becomes "1:30" and 0 becomes "0:00". A
                        ' value the format check rejects is shown as an empty cell.
                        strDuree = matriceRow.DUREE_TRANSITION
                        If Controle_Format(strDuree) Then
                            strTab(iCpt) = strDuree
                        Else
                            strTab(iCpt) = String.Empty
                        End If

                    End If
                Next


                gri_matrice.Rows.Add(strTab)
            Next

            'reecriture de l'entete de col = ligne 
            For j = 0 To iCpt - 1
                gri_matrice.Rows(j).HeaderCell.Value = _tabElement(j).LIB_ELEMENT_TECHNIQUE
            Next

            ' The row header is the widest label (at most 250) plus 40, and never less than 100.
            If (intLargeurMax + 40) > 100 Then
                Me.gri_matrice.RowHeadersWidth = intLargeurMax + 40
            Else
                Me.gri_matrice.RowHeadersWidth = 100
            End If
        End If


        gri_matrice.Refresh()

    End Sub
    Private Sub gri_matrice_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_matrice.CellEndEdit
        Dim strValeur As String
        'v 3.1 gestion des modifs en double click
        If _batch Then Exit Sub

        'partie batch 3.1
        'changement d'une valeur
        'déclaclenchement dans les events Validating et cellendedit 
        'PTZ:2473 Changement des conditions IF
        If IsDBNull(gri_matrice.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = False Then
            strValeur = gri_matrice.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            If Not strValeur Is Nothing Then
                If Controle_Format(strValeur) Then

                    gri_matrice.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = strValeur
                    'creation sous condition de la ligne , 
                    'element relié ou non au tableau
                    'verif integrité table relation 
                End If
            End If
        End If


        gri_matrice.Rows(e.RowIndex).ErrorText = String.Empty
    End Sub

    Private Sub gri_matrice_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_matrice.CellEnter

        ' The diagonal (a value to itself) and read-only mode are never editable. The diagonal is
        ' also colored in CellFormatting.
        If e.ColumnIndex = e.RowIndex _
            Or Not _blnModification Then

            '2584 si en consulation o 1 diagonale ou pas les droits de modif
            gri_matrice.CurrentCell.ReadOnly = True

        Else

            'mode batch  
            'beginedit force la validation de la cellule 
            'donc declanchement de la modif et enregistrement
            gri_matrice.BeginEdit(False)

        End If


    End Sub

    Private Sub gri_matrice_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles gri_matrice.CellFormatting
        'coloration de la diagonale de la grille
        If e.ColumnIndex = e.RowIndex Then e.CellStyle.BackColor = Color.LemonChiffon
    End Sub

    Private Sub gri_matrice_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles gri_matrice.CellValidating
        Dim dureeTransition As Integer
        Dim matriceRow As dsMatriceTransition.MATRICE_TRANSITIONRow
        Dim txt As String = e.FormattedValue
        If _batch Then Exit Sub
        _batch = True

        ' An invalid entry cancels validation and keeps the focus in the cell, with the message
        ' shown on the row.
        If Not Controle_Format(txt) Then

            gri_matrice.Rows(e.RowIndex).ErrorText = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2725", "La valeur saisie doit être de la forme numérique (expression des minutes) ou de la forme temporel 0(h|H)0 ou 0:0.%/La valeur ne peut excéder 8760 heures (1 an)")
            e.Cancel = True
            _batch = False
        Else

            ' txt has already been rewritten in place by Controle_Format (ByRef), for example "90"
            ' to "1:30", so the conversion sees hours and minutes and returns 90. Reversing these
            ' two calls turns every minutes-only entry into 0.
            dureeTransition = f_Convertit_Minutes(txt)

            If dureeTransition < 0 Then
                'valeur entrée négative
                e.Cancel = True
                gri_matrice.Rows(e.RowIndex).ErrorText = _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2726", "La valeur saisie doit être un entier positif ou nul")
                _batch = False
            Else
                'valeur positive ou nulle

                If Not e.Cancel And Not _selectedConfigElement Is Nothing Then
                    matriceRow = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.FindByCOD_RESSOURCENUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE_PRECCOD_ELEMENT_TECHNIQUE_SUIV(_selectedRessource.COD_RESSOURCE, _selectedConfigElement.NUM_ELEMENT_TECHNIQUE, _tabElement(e.RowIndex).COD_ELEMENT_TECHNIQUE, _tabElement(e.ColumnIndex).COD_ELEMENT_TECHNIQUE)
                    'test sur le tableau element_technique si l'element existe sinon pas d enregistrement 
                    If _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE, _tabElement(e.RowIndex).COD_ELEMENT_TECHNIQUE) Is Nothing OrElse _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUECOD_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE, _tabElement(e.RowIndex).COD_ELEMENT_TECHNIQUE) Is Nothing Then
                        _batch = False
                        Exit Sub

                    End If


                    ' Only non-zero durations are stored. An empty cell or 0:00 converts to 0 and
                    ' deletes any existing row, so the matrix table holds non-zero from/to pairs
                    ' only.
                    If matriceRow Is Nothing AndAlso dureeTransition > 0 Then 'pas d'enreg existant mais une durée de transition definie
                        matriceRow = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.NewMATRICE_TRANSITIONRow
                        ' The row index is the previous value and the column index is the next
                        ' value. This matches the lookup in f_remplirMatrice and the grid layout
                        ' of value in rows to value in columns.
                        matriceRow.COD_ELEMENT_TECHNIQUE_PREC = _tabElement(e.RowIndex).COD_ELEMENT_TECHNIQUE
                        matriceRow.COD_ELEMENT_TECHNIQUE_SUIV = _tabElement(e.ColumnIndex).COD_ELEMENT_TECHNIQUE
                        matriceRow.COD_RESSOURCE = _selectedRessource.COD_RESSOURCE
                        matriceRow.DUREE_TRANSITION = dureeTransition
                        matriceRow.NUM_ELEMENT_TECHNIQUE = _selectedConfigElement.NUM_ELEMENT_TECHNIQUE

                        _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Rows.Add(matriceRow)
                    ElseIf Not matriceRow Is Nothing AndAlso dureeTransition > 0 Then
                        matriceRow.DUREE_TRANSITION = dureeTransition
                    ElseIf Not matriceRow Is Nothing AndAlso dureeTransition = 0 Then
                        matriceRow.Delete()
                    End If
                End If
                _batch = False
            End If
        End If
    End Sub

    Private Sub gri_matrice_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles gri_matrice.DataError

        'modif 2473 si erreur sur saisie de donnees specifiees dans valid même message que celui de validaiton de la donnée

        MessageBox.Show(Me, _oLocal.GetText(CInt(My.Resources.Resources.ID_RES), "_#2726", "La valeur saisie doit être un entier positif ou nul"), Me.Text)

        e.Cancel = True
    End Sub
#End Region

#Region "Gestion du temps fixe"

    Private Sub f_changerActivationTempsFixe(ByVal p_actif As Boolean)
        Dim iFlagActif As Short = IIf(p_actif, 1, 0)
        Dim rowTransition As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow

        If _selectedRessource Is Nothing Or _selectedConfigElement Is Nothing Then Exit Sub


        rowTransition = _selectedRessource.GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE)

        ' Same creation rule as for the matrix, but with the fixed-time flag set and the matrix
        ' flag off.
        If rowTransition Is Nothing Then
            rowTransition = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.NewRESSOURCE_ELEMENT_TECHNIQUERow
            rowTransition.FLAG_ACTIVE_DUREE_TRANSITION_FIXE = iFlagActif
            rowTransition.FLAG_ACTIVE_MATRICE_TRANSITION = False
            rowTransition.FLAG_ELEMENT_TECHNIQUE_VISIBLE = True
            rowTransition.COD_RESSOURCE = _selectedRessource.COD_RESSOURCE
            rowTransition.DUREE_TRANSITION_FIXE = 0
            rowTransition.NUM_ELEMENT_TECHNIQUE = _selectedConfigElement.NUM_ELEMENT_TECHNIQUE
            _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.AddRESSOURCE_ELEMENT_TECHNIQUERow(rowTransition)
        Else
            rowTransition.FLAG_ACTIVE_DUREE_TRANSITION_FIXE = iFlagActif
        End If

    End Sub

    Private Function f_isTempsFixeActif() As Boolean
        If _selectedConfigElement Is Nothing OrElse _selectedRessource Is Nothing Then
            Return False
        End If

        Dim rowTransition As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow
        rowTransition = _selectedRessource.GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE)

        If rowTransition Is Nothing Then
            Return False
        Else
            Return rowTransition.FLAG_ACTIVE_DUREE_TRANSITION_FIXE
        End If
    End Function

    Private Sub f_raffraichirTempsFixe()
        Dim rowTransitionFixe As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow

        If _batch Then Exit Sub
        _batch = True

        If _selectedConfigElement Is Nothing OrElse _selectedRessource Is Nothing Then
            txt_TempsFixe.ReadOnly = True
            txt_TempsFixe.Valeur = 0
            _batch = False
            Exit Sub
        End If

        rowTransitionFixe = _selectedRessource.GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE)

        If rowTransitionFixe Is Nothing OrElse Not rowTransitionFixe.FLAG_ACTIVE_DUREE_TRANSITION_FIXE Then

            txt_TempsFixe.ReadOnly = True
            txt_TempsFixe.Valeur = 0
            ' _batch is True here, so the CheckedChanged handler does not write the flag back.
            chk_activerFixe.Checked = False

        Else
            txt_TempsFixe.Valeur = rowTransitionFixe.DUREE_TRANSITION_FIXE
            chk_activerFixe.Checked = True
            ' Editable only outside read-only mode.
            txt_TempsFixe.ReadOnly = IIf(_blnModification, False, True)

        End If
        _batch = False

    End Sub


#End Region
#End Region

    Private Sub trv_ressource_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trv_ressource.BeforeSelect
        ' A pending cell edit is committed while the old machine is still selected, so the value
        ' is validated and stored against it.
        gri_matrice.EndEdit() 'force l'enregistrement  fermeture de la cellule éditée
        ' Nodes drawn in gray text cannot be selected.
        If e.Node.ForeColor = SystemColors.GrayText Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmTempsTransition_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        ' Each of the two side lists takes 20% of the form width.
        Me.pnl_Liste_Ressource.Width = CInt(Me.Width * 0.2)
        Me.pnl_Liste_Elements_Technique.Width = CInt(Me.Width * 0.2)

        ' Height is snapped so the element list shows whole items. Example with ItemHeight 13 and
        ' height 612: (612 - 106) mod 13 = 12, which gives 106 + 38 * 13 + 13 + 4 = 617.
        If (Height - 106) Mod lst_elementTechnique.ItemHeight > 0 Then
            Me.Height = 106 + Fix((Height - 106) / lst_elementTechnique.ItemHeight) * lst_elementTechnique.ItemHeight + lst_elementTechnique.ItemHeight + 4

        End If
    End Sub
#Region "Controle du format"

    'PTZ:2256: Modification de la gestion du format en saisie de la grille
    Private Function Controle_Format(ByRef p_strValeur As String) As Boolean
        Dim intTmp As Integer = 0
        Dim str As String
        'controle sur la chaine vide
        If p_strValeur.Trim.Length = 0 Then
            ' Blank input is accepted unchanged. Callers treat it as a zero duration.
            Return True
        End If

        'traite le cas 
        'valeur seule expression num
        'valeur seule expression temporelle


        ' Test du format suivant notation x:yyyy
        ' traite 3 elements 
        '1 valeur entiere négative ou positive 
        '2 le séparateur : ou h ou H
        '3 le séparateur : ou h ou H
        'le dernier (yyyy) correspond aux minutes, donc pas de border values
        '(à partir du moment où un border value possible c'est sur les heures 0 à 24 heures

        'controle sur la format x:yyyy
        'version avec affichage des secondes notammt

        str = "^([0-9]*)[\s]*([:|h|H]?)[\s]*([0-9]{0,2})$"
        'PTZ:2256 Modification les deux parties controles 2 puis 3 on supprime les {},une des parties doit etre renseignée 



        ' Regex expression
        Dim oRegex As Regex = New Regex(str)


        ' Result of the match
        ' &Groups
        Dim oMatch As Match = oRegex.Match(p_strValeur.Trim)

        'verfifie si valeur vide
        If oMatch.Captures.Count > 0 Then
            'la chaine de caractere correspond au format donc on decompose .
            'controle groupe 3 à 5 ( partie ss et grpe 4  ) 
            'on traite le cas ou l'on est dans les minutes seules ( soit on a la chaine minute seul 0000
            ' soit on a une chaine hh mm c'est donc minute seul 
            If oMatch.Groups(3).Value.Trim.Length = 0 Then
                'toujours dans le cas des minutes seules 00
                'controle grp 5 à "" vide donc on controle grp 3
                If oMatch.Groups(1).Value.Trim.Length = 0 Then
                    Return False
                End If
                '1 gere le cas ou le seul caractere est le separateur
                'PTZ: 2473 Dans le cas d'un separateur , ajout du controle >0
                intTmp = 0
                ' Too many digits for an Integer make TryParse fail. The caller's text is then
                ' cleared and the value is rejected.
                If Integer.TryParse(oMatch.Groups(1).Value, intTmp) = False Then
                    p_strValeur = String.Empty
                    Return False
                End If
                ' Digits with no separator are minutes, capped at 525600 (8760 * 60). Example:
                ' "90" becomes "1:30" and "5" becomes "0:05".
                If oMatch.Groups(2).Value.Length = 0 AndAlso intTmp <= 525600 Then
                    'valeur seule en minutes  le 00 sera mis en auto
                    'affichage cas grand nbre 16  
                    p_strValeur = Integer.Parse(Int(intTmp / 60)) & ":" & String.Format("{0:00}", Integer.Parse(Int(intTmp Mod 60)))

                ElseIf oMatch.Groups(2).Value = ":" AndAlso intTmp <= 8760 Then
                    'valeur en heures 0x00 
                    p_strValeur = intTmp & ":00"
                ElseIf oMatch.Groups(2).Value.ToUpper = "H" AndAlso intTmp <= 8760 Then
                    'valeur en heures Oh 
                    p_strValeur = intTmp & ":00"
                Else
                    Return False
                End If
            Else
                'toujours dans le cas des minutes seules 00:00
                '2473 si 1 est supprimé donc pas de y 1 (hh) alors 1: 05 --> :05 
                'et non pas 0:51


                intTmp = 0
                If Integer.TryParse(oMatch.Groups(1).Value, intTmp) = False OrElse intTmp > 8760 Then
                    Return False
                End If

                'si on a une valeur groupe 1 en heures 
                'on l'ajoute en convertissant le nobre css dgroup3( minutes )
                If oMatch.Groups(1).Value.Trim.Length > 0 Then
                    'comparaison sur l'heure si minute supperieure 
                    If Integer.Parse(oMatch.Groups(3).Value) = 60 Then
                        ' Minutes of exactly 60 carry one hour and are shown as ":00".
                        p_strValeur = intTmp + 1 & ":00"
                    ElseIf Integer.Parse(oMatch.Groups(3).Value) = 0 And intTmp = 0 Then
                        p_strValeur = String.Empty
                    Else
                        Dim minuteTmp As Integer = Integer.Parse(oMatch.Groups(3).Value)
                        ' The existing comment's example applies: the hour is carried and minutes
                        ' above 60 wrap modulo 60.
                        If minuteTmp > 60 Then
                            'Modif PTZ:2473 l r du 8 modif pour gerer les miutes > 60 
                            '8:87 -> 9:87 -->9:27 
                            intTmp = intTmp + 1
                            minuteTmp = minuteTmp Mod 60
                        End If
                        ' Minutes are always padded to two digits, so "2:5" becomes "2:05".
                        p_strValeur = intTmp & ":" & String.Format("{0:00}", minuteTmp)


                    End If
                Else
                    ' A minutes-only entry such as ":45" becomes "0:45", ":60" becomes "1:00", and
                    ' ":0" becomes empty.
                    If Integer.TryParse(oMatch.Groups(3).Value, intTmp) AndAlso intTmp = 60 Then
                        p_strValeur = "1:00"
                    ElseIf intTmp = 0 Then
                        p_strValeur = String.Empty
                    Else
                        p_strValeur = "0:" & String.Format("{0:00}", intTmp)
                    End If

                End If


            End If
        Else
            'EN EREUR 
            'ON MODIFIE PAS LA VALEUR ET ON KO
            Return False
        End If

        Return True
    End Function

    Private Function f_Convertit_Minutes(ByVal p_strValeur As String) As Integer
        Dim intReturn As Integer = 0
        'controle sur la chaine vide
        If p_strValeur.Trim.Length = 0 Then
            intReturn = 0
        Else

            'on tente d'appliquer le format de la chaine
            Dim str As String = "^([0-9]*)[\s]*([:|h|H]?)[\s]*([0-9]{0,2})$"

            ' Regex expression
            Dim oRegex As Regex = New Regex(str)


            ' Result of the match
            ' &Groups
            Dim oMatch As Match = oRegex.Match(p_strValeur.Trim)

            'verfifie si valeur vide
            If oMatch.Captures.Count > 0 AndAlso oMatch.Groups(1).Value.Trim.Length > 0 _
                    And oMatch.Groups(3).Value.Trim.Length > 0 _
                    AndAlso Integer.TryParse(oMatch.Groups(1).Value, intReturn) _
                    AndAlso Integer.TryParse(oMatch.Groups(3).Value, intReturn) _
                    AndAlso Integer.Parse(oMatch.Groups(1).Value) <= 8760 Then
                'ok toutes conditions vérifiées 
                'on calcule la valeur en minutes cad hh *60 + mm 
                intReturn = (Integer.Parse(oMatch.Groups(1).Value) * 60) + Integer.Parse(oMatch.Groups(3).Value)

            End If

        End If
        Return intReturn
    End Function
    Private Sub txt_TempsFixe_Validated1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_TempsFixe.Validated
        'en mode batch 2473 du 10 aout 2009 
        'le test est effectué dans le changed attention aux eventuelles double appels dans les events 
        Dim rowTransitionFixe As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow

        If _batch Then Exit Sub
        _batch = True

        If _selectedConfigElement Is Nothing OrElse _selectedRessource Is Nothing Then
            txt_TempsFixe.ReadOnly = True
            txt_TempsFixe.Valeur = 0
            _batch = False
            Exit Sub
        End If

        rowTransitionFixe = _selectedRessource.GetRESSOURCE_NUM_ELEMENT_TECHNIQUE(_selectedConfigElement.NUM_ELEMENT_TECHNIQUE)

        If rowTransitionFixe Is Nothing OrElse Not rowTransitionFixe.FLAG_ACTIVE_DUREE_TRANSITION_FIXE Then

            txt_TempsFixe.ReadOnly = True
            txt_TempsFixe.Valeur = 0
            chk_activerFixe.Checked = False

        Else
            'on met à jour le flag du click sur la checkbox
            chk_activerFixe.Checked = True
            'on met à jour le chmp duree transition fixe avec la valeur invalid et rollback press 
            'on initializatier avec la valeur saisie
            rowTransitionFixe.DUREE_TRANSITION_FIXE = txt_TempsFixe.Valeur

            txt_TempsFixe.ReadOnly = False


        End If

        _batch = False

    End Sub

#End Region
    Private Sub trv_ressource_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles trv_ressource.DrawNode

        Dim myBrush As New SolidBrush(SystemColors.MenuHighlight)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        Dim r As New Rectangle(e.Bounds.Location, e.Bounds.Size)
        r.Width = e.Graphics.MeasureString(e.Node.Text, trv_ressource.Font, trv_ressource.Font.Size, sf).Height + 3

        If (e.Node.IsSelected) Then

            ' Selected nodes get a highlight background with white text. All other nodes are drawn
            ' in black.
            e.Graphics.FillRectangle(myBrush, e.Bounds)

            e.Graphics.DrawString(e.Node.Text, trv_ressource.Font, Brushes.White, r, sf)
        Else
            e.Graphics.DrawString(e.Node.Text, trv_ressource.Font, Brushes.Black, r, sf)
        End If
        myBrush.Dispose()
        sf.Dispose()
    End Sub

    Private Sub frmTempsTransition_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Applies the resize rules once at first display, since ResizeEnd is not raised on
        ' opening.
        frmTempsTransition_ResizeEnd(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Click is raised after CheckedChanged has already applied the new state. Unchecking therefore
    ''' removes every matrix cell of this machine and element. The filter on both keys leaves other
    ''' elements' matrices and the fixed duration untouched.
    ''' </summary>
    Private Sub chk_activerMatrice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_activerMatrice.Click
        Dim strFiltre As String
        If chk_activerMatrice.Checked = False Then
            strFiltre = String.Empty
            ' The box is enabled only when a machine and an element are selected and editing is
            ' allowed (f_raffraichirMatrice). The handler relies on that and does not test for
            ' Nothing.
            strFiltre = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.COD_RESSOURCEColumn.ColumnName & " = " & PrepareString(_selectedRessource.COD_RESSOURCE)
            'PTZ:2473 Ajout du filtre pour que la durée du temps du fixe ne soit pas effacée si on passe à matrice
            strFiltre = strFiltre & " AND " & Me._oPlanning.dsMatriceTransition.MATRICE_TRANSITION.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & _selectedConfigElement.NUM_ELEMENT_TECHNIQUE.ToString
            ' Select returns an array, so deleting rows inside the loop does not disturb the
            ' iteration.
            Dim rows As DataRow() = DirectCast(Me._oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Select(strFiltre, "", DataViewRowState.CurrentRows), DataRow())
            Dim row As dsMatriceTransition.MATRICE_TRANSITIONRow
            For Each row In rows
                row.Delete()
            Next
        End If
    End Sub
End Class
