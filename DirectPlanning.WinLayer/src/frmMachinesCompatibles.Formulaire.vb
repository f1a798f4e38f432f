' Windows form that shows, for one operation, which machines are compatible with it, grouped into
' families, along with the default setting time and rate controls. The constructor stores the
' shared bag and planning, creates one activity manager and localizes the texts.
' Formulaire_Configurer then fills the operation list, loads the chosen activity and its families,
' rebuilds the compatible-machine tree and the available list, and works out the modification
' right that Formulaire_Agencer applies to every editing control. When the form closes, each
' loaded manager is validated and saved. Formulaire_Fermer instead cancels and drops all three
' managers, so after it runs there is nothing left to save.
Imports CalreVo
Imports CalreVo.Tools
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer
Imports DirectPlanning.DataLayer
Imports DirectPlanning.CoreData
Imports System.Windows.Forms.VisualStyles

Partial Public Class frmMachinesCompatibles
    Inherits System.Windows.Forms.Form

    Private _DragObjectName As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Me.New() must run first so InitializeComponent has created the controls before
    ''' Formulaire_Initiaiser writes their texts. The reference quantity then starts at -1 and the
    ''' four technical element codes start empty, until callers set them through the properties.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        Me.New()
        Me._oBag = p_oBag
        Me._oPlanning = p_oPlanning
        ' This single activity manager is reused across calls, because Formulaire_Configurer
        ' unloads it and reloads it each time rather than creating a new one.
        Me._oclaActivite = New claAppGestionActivite(Me._oBag, Me._oPlanning)
        Formulaire_Initiaiser()
        Me._intQuantite_Reference = -1
        Me._strCodeElementTechnique_Passage_1 = String.Empty
        Me._strCodeElementTechnique_Passage_2 = String.Empty
        Me._strCodeElementTechnique_Reglage_1 = String.Empty
        Me._strCodeElementTechnique_Reglage_2 = String.Empty
    End Sub

    ''' <summary>
    ''' Holds -1 from the constructor until a caller assigns a value.
    ''' </summary>
    Public Property Quantite_Reference() As Integer
        Get
            Return Me._intQuantite_Reference
        End Get
        Set(ByVal value As Integer)
            Me._intQuantite_Reference = value
        End Set
    End Property

    Public Property Code_Element_Technique_Passage_1() As String
        Get
            Return Me._strCodeElementTechnique_Passage_1
        End Get
        Set(ByVal value As String)
            Me._strCodeElementTechnique_Passage_1 = value
        End Set
    End Property

    Public Property Code_Element_Technique_Passage_2() As String
        Get
            Return Me._strCodeElementTechnique_Passage_2
        End Get
        Set(ByVal value As String)
            Me._strCodeElementTechnique_Passage_2 = value
        End Set
    End Property

    Public Property Code_Element_Technique_Reglage_1() As String
        Get
            Return Me._strCodeElementTechnique_Reglage_1
        End Get
        Set(ByVal value As String)
            Me._strCodeElementTechnique_Reglage_1 = value
        End Set
    End Property

    Public Property Code_Element_Technique_Reglage_2() As String
        Get
            Return Me._strCodeElementTechnique_Reglage_2
        End Get
        Set(ByVal value As String)
            Me._strCodeElementTechnique_Reglage_2 = value
        End Set
    End Property

#Region " M i s e    e n    F o r m e "

    ''' <summary>
    ''' Returns True only when the selected operation has a non-empty code and the activity manager
    ''' loads it. If p_CodeOperation matches no list item, the previous selection stays in place. On
    ''' the first call that is index 0, so an unknown code "X" silently configures the form for the
    ''' first operation. p_CodeOperation is only read.
    ''' </summary>
    Public Function Formulaire_Configurer(ByRef p_CodeOperation As String, Optional ByVal p_blnModification As Boolean = True, Optional ByVal p_strRessource As String = "") As Boolean


        ' Stays False during the whole reload and becomes True only at the end of a successful
        ' load, so a failed call leaves it False.
        _blnFormulaireCharger = False

        ' Charge la liste des opérations.
        Call f_Charger_Liste_Operation()

        ' Sélectionne l'operation demandé...
        If p_CodeOperation.Trim.Length > 0 Then

            ' Localise la ressource dans la liste...
            For Each item As cboItem In Me.lst_Operation.Items

                ' The comparison is exact, without trimming or case folding, even though the
                ' emptiness test above trims.
                If item.Valeur = p_CodeOperation Then

                    Me.lst_Operation.SelectedItem = item

                    Exit For

                End If

            Next

        End If

        ' Charge l'opération. 
        Me._oclaActivite.Decharger()

        ' Because of AndAlso, Charger is never called with an empty code. The Decharger call just
        ' before releases whatever activity the previous configuration had loaded.
        If Not GetCodeOperationSelection.Trim.Length = 0 AndAlso Me._oclaActivite.Charger(GetCodeOperationSelection) Then
            ' Selection d'une opération valide...

            Me._oclaActivite.Charger_RessourceFamille(True)

            ' Charge les machines compatibles...
            Call f_Charger_Liste_Machines_Compatible()

            ' Charge les machines disponibles...
            Call f_Charger_Liste_Machines_Disponible()

            ' Charge les informations de l'activité
            Call f_Charger_Informations_Activite()

            ' Droit de modification pour le formulaire...
            If p_blnModification = False Or Me._oPlanning.ModeSaisie = eModeSaisie.en_consultation Or Not (Me._oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.MODIFICATION) OrElse Me._oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.MODIF_RESSSOURCES)) Then

                ' Editing is refused if the caller passed False, if the planning is in
                ' consultation mode, or if the user has neither the MODIFICATION access level nor
                ' the MODIF_RESSSOURCES role.
                Me._blnDroitModification = False
                ' The EndsWith check stops the consultation suffix from being appended again each
                ' time the form is reconfigured.
                If Not Me.Text.EndsWith(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1380", "(Mode consultation)")) Then Me.Text = Me.Text & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1380", "(Mode consultation)")

            Else

                Me._blnDroitModification = True

            End If

            ' Must come after the right is decided, since it copies _blnDroitModification into the
            ' Enabled state of the controls.
            Call Formulaire_Agencer()

            ' This is a fallback only: f_Charger_Liste_Machines_Compatible normally selects the
            ' first family already.
            If Me.trv_Machines_Compatibles.SelectedNode Is Nothing AndAlso Me.trv_Machines_Compatibles.Nodes.Count > 0 Then

                Me.trv_Machines_Compatibles.SelectedNode = Me.trv_Machines_Compatibles.Nodes(0)

            End If

            ' Positionnement sur la machine souhaiter..
            If p_strRessource.Trim.Length > 0 Then

                ' A separate resource manager is used here only to read the resource code. It is
                ' unloaded afterwards whether or not Charger succeeded.
                Dim oclaRessource As New claAppGestionRessource(Me._oBag, Me._oPlanning)

                ' Charge la ressource dans le gestionnaire...
                If oclaRessource.Charger(p_strRessource) Then

                    For Each nodeFamille As TreeNode In Me.trv_Machines_Compatibles.Nodes

                        ' Find searches node Name values, which the tree builder sets to
                        ' COD_RESSOURCE. If the machine sits in several families, each match
                        ' overwrites the selection, so the last one found ends up selected.
                        For Each nodeMachine As TreeNode In nodeFamille.Nodes.Find(oclaRessource.Enregistrement.COD_RESSOURCE, True)
                            Me.trv_Machines_Compatibles.SelectedNode = nodeMachine
                        Next

                    Next

                End If

                oclaRessource.Decharger()

            End If

            ' The button bars follow the final selection, which can still be Nothing when the tree
            ' is empty.
            Call Actualise_Barre_Bouton_Compatible(Me.trv_Machines_Compatibles.SelectedNode)

            Call Actualise_Barre_Bouton_Disponible(Me.trv_Machine_Disponibles.SelectedNode)

            ' Affichage de la famille sélectionnée..

            Me.lbl_Titre_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1381", "Machines compatibles avec l'opération « %1 »", Me._oclaActivite.Enregistrement.LIB_ACTIVITE)

            Me._blnFormulaireCharger = True

            Return True

        Else

            ' On failure the modification right, the controls and the loaded flag are left as they
            ' were set above, with the flag still False.
            Return False

        End If
    End Function

    ''' <summary>
    ''' Each GetText call takes the resource ID, a text key, a fallback text and optional values for
    ''' %1.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        Me.txt_Operation.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération")

        'Panel bas
        Me.txt_Unite_Oeuvre.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1382", "Unité d'œuvre")
        Me.txt_Reglage_defaut.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1383", "Temps de réglage par défaut :")
        Me.txt_Reglage_defaut.LabelUnite = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1384", "h")
        Me.txt_Cadence_Defaut.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1385", "Cadence moyenne par défaut :")
        ' The rate field deliberately shows no unit label.
        Me.txt_Cadence_Defaut.LabelUnite = String.Empty
        Me.chk_Cadence_Impose.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1386", "Imposer une cadence")
        Me.chk_Reglage_Impose.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1387", "Imposer un temps de réglage")
        Me.rdo_Reglage_Imposer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1388", "Temps de réglage imposé :")
        ' The %1 placeholder receives a newline so that the long radio captions wrap onto two
        ' lines.
        Me.rdo_Reglage_1_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1389", "Temps de réglage dépendant d'un %1 élément technique :", System.Environment.NewLine)
        Me.rdo_Reglage_2_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1390", "Temps de réglage dépendant de deux %1 éléments techniques :", System.Environment.NewLine)
        Me.rdo_Cadence_Impose.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1391", "Cadence imposée :")
        Me.rdo_Cadence_Plage.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1392", "Cadence par plage de quantité :")
        Me.rdo_Cadence_Plage_1_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1393", "Cadence par plage de quantité et dépendant %1 d'un élément technique :", System.Environment.NewLine)
        Me.rdo_Cadence_Plage_2_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1394", "Cadence par plage de quantité et dépendant %1 de deux éléments techniques :", System.Environment.NewLine)
        Me.btn_Saisie_Reglage_1_tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1395", "Saisie")
        Me.btn_Saisie_Reglage_2_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1395", "Saisie")
        Me.btn_Cadence_Plage.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1395", "Saisie")
        Me.btn_Cadence_Plage_1_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1395", "Saisie")
        Me.btn_Cadence_Plage_2_Tech.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1395", "Saisie")
        Me.btn_terminer.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1058", "Terminer")
        Me.btn_Copier_Vers.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1057", "Copier vers …")
        Me.lin_Reglage_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1396", "Pour cette machine")
        Me.lin_Cadence_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1396", "Pour cette machine")
        Me.lin_Reglage_Operation.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1397", "Pour cette opération")
        Me.lin_Cadence_Operation.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1397", "Pour cette opération")

        'Panel gauche
        Me.ts_btn_Modifier_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1398", "Modifier machine")
        Me.ts_btn_Ajouter_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1399", "Ajouter machine")
        Me.ts_btn_Supprimer_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1400", "Retirer machine")
        Me.ts_btn_Nouvelle_Famille.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0606", "Nouveau")
        Me.ts_btn_Modifier_Famille.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1401", "Modifier")
        Me.ts_btn_Supprimer_Famille.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1169", "Supprimer")

        'Titres
        Me.lbl_Titre_Gauche.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1402", "Familles de machines compatibles entre elles")
        Me.lbl_Titre_Droite.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1403", "Machines disponibles")
        Me.lbl_Titre_Bas.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1404", "Aucune Machine sélectionnée")
        ' Formulaire_Configurer may later append the consultation-mode suffix to this title.
        Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1405", "Opérations, machines compatibles, temps de réglage et cadences")

        'Outils gauche
        Me.lbl_Ressource.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1406", "Opérations")
        ' The title starts with an empty operation name. Formulaire_Configurer replaces it using
        ' key _#1381 and the activity label.
        Me.lbl_Titre_Machine.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1407", "Machines compatibles avec l'opération '%1'", "")

    End Sub

    ''' <summary>
    ''' Each of the three managers is saved only if it is loaded and its Valider call returns True.
    ''' A manager that fails validation is skipped, and nothing is reported here.
    ''' </summary>
    Private Sub Formulaire_Enregistrer()
        Dim intListeAbsente As Integer

        If Not Me._oclaActivite Is Nothing AndAlso Me._oclaActivite.EstCharger() Then
            ' Charge l'opération. 
            intListeAbsente = -1
            If Me._oclaActivite.Valider(intListeAbsente) Then
                Me._oclaActivite.Enregistrer()

            End If

        End If

        If Not Me._oclaRessource Is Nothing AndAlso Me._oclaRessource.EstCharger() Then
            ' Charge machine. 
            intListeAbsente = -1
            If Me._oclaRessource.Valider(intListeAbsente) Then
                Me._oclaRessource.Enregistrer()

            End If

        End If

        If Not Me._oclaActiviteRessource Is Nothing AndAlso Me._oclaActiviteRessource.EstCharger() Then
            ' Charge les machines. 
            intListeAbsente = -1
            If Me._oclaActiviteRessource.Valider(intListeAbsente) Then
                Me._oclaActiviteRessource.Enregistrer()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Cancels pending changes before unloading each manager, then drops the references. Called
    ''' before the form closes, this leaves Formulaire_Enregistrer with nothing to save, and
    ''' Formulaire_Configurer would then find no activity manager.
    ''' </summary>
    Public Sub Formulaire_Fermer()

        If Not Me._oclaActivite Is Nothing AndAlso Me._oclaActivite.EstCharger() Then
            Me._oclaActivite.Annuler()
            Me._oclaActivite.Decharger()
        End If

        If Not Me._oclaRessource Is Nothing AndAlso Me._oclaRessource.EstCharger() Then
            Me._oclaRessource.Annuler()
            Me._oclaRessource.Decharger()
        End If

        If Not Me._oclaActiviteRessource Is Nothing AndAlso Me._oclaActiviteRessource.EstCharger() Then
            Me._oclaActiviteRessource.Annuler()
            Me._oclaActiviteRessource.Decharger()
        End If

        Me._oclaActivite = Nothing
        Me._oclaRessource = Nothing
        Me._oclaActiviteRessource = Nothing

    End Sub

    ''' <summary>
    ''' Runs validation on the two imposed-value fields before saving. As written it returns True in
    ''' every case, so closing goes on to save.
    ''' </summary>
    Private Function Formulaire_Valider() As Boolean

        Me.txt_Reglage_Impose.Validate()
        Me.txt_Cadence_Impose.Validate()

        Return True

    End Function

    ''' <summary>
    ''' Initialization currently consists only of localizing the texts.
    ''' </summary>
    Private Sub Formulaire_Initiaiser()
        Formulaire_Localiser()

    End Sub

    ''' <summary>
    ''' Every editing entry point, including the toolbar buttons, the setting and rate options,
    ''' copying and drag-and-drop, follows the single _blnDroitModification flag.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        Me.ts_btn_Ajouter_Machine.Enabled = Me._blnDroitModification
        Me.ts_btn_Modifier_Famille.Enabled = Me._blnDroitModification
        Me.ts_btn_Modifier_Machine.Enabled = Me._blnDroitModification
        Me.ts_btn_Nouvelle_Famille.Enabled = Me._blnDroitModification
        Me.ts_btn_Supprimer_Famille.Enabled = Me._blnDroitModification
        Me.ts_btn_Supprimer_Machine.Enabled = Me._blnDroitModification

        Call f_Reglages_Actifs()

        Call f_Cadences_Actives()

        Me.btn_Copier_Vers.Enabled = Me._blnDroitModification

        ' L'arbre des machines disponibles ne peut être en Drag and Drop que si le mode est en saisie...
        Me.trv_Machine_Disponibles.AllowDrop = Me._blnDroitModification
        ' Drag-and-drop is allowed in both trees only when editing is permitted.
        Me.trv_Machines_Compatibles.AllowDrop = Me._blnDroitModification

    End Sub

    Private Sub f_Reglages_Actifs()

        Me.chk_Reglage_Impose.Enabled = Me._blnDroitModification

        Me.rdo_Reglage_Imposer.Enabled = Me._blnDroitModification
        Me.rdo_Reglage_1_Tech.Enabled = Me._blnDroitModification
        Me.rdo_Reglage_2_Tech.Enabled = Me._blnDroitModification

        Me.txt_Reglage_Impose.Enabled = Me._blnDroitModification

    End Sub

    Private Sub f_Cadences_Actives()

        Me.chk_Cadence_Impose.Enabled = Me._blnDroitModification

        Me.rdo_Cadence_Impose.Enabled = Me._blnDroitModification
        Me.rdo_Cadence_Plage.Enabled = Me._blnDroitModification
        Me.rdo_Cadence_Plage_1_Tech.Enabled = Me._blnDroitModification
        Me.rdo_Cadence_Plage_2_Tech.Enabled = Me._blnDroitModification

        Me.txt_Cadence_Impose.Enabled = Me._blnDroitModification

    End Sub

    ''' <summary>
    ''' Escape closes the form, and that close goes through FormClosing, so pending changes are
    ''' validated and saved rather than discarded.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Every close attempt saves whatever can be saved. The close is cancelled only when
    ''' Formulaire_Valider returns False.
    ''' </summary>
    Private Sub frmMachinesCompatibles_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.Formulaire_Valider Then
            Me.Formulaire_Enregistrer()

        Else
            e.Cancel = True

        End If


    End Sub

#End Region

#Region " P a r t i e    L i s t e    O p é r a t i o n "

    ''' <summary>
    ''' Returns an empty string when nothing is selected. The selected item is assumed to be a
    ''' cboItem.
    ''' </summary>
    Private Function GetCodeOperationSelection() As String

        Dim strCodeOperation As String = String.Empty

        If Not Me.lst_Operation.SelectedItem Is Nothing Then

            strCodeOperation = CType(Me.lst_Operation.SelectedItem, cboItem).Valeur

        End If

        Return strCodeOperation

    End Function

    ''' <summary>
    ''' Fills the list only while it is empty, so reconfiguring keeps the existing items and current
    ''' selection. Rows come sorted by ORDRE and include only current rows, which excludes deleted
    ''' ones. The first item is selected once the list is filled.
    ''' </summary>
    Private Sub f_Charger_Liste_Operation()

        If Me.lst_Operation.Items.Count = 0 Then

            Dim oActivite As dsActivite.ACTIVITERow

            For Each row As System.Data.DataRow In Me._oPlanning.dsActivite.ACTIVITE.Select(String.Empty, "ORDRE", DataViewRowState.CurrentRows)

                oActivite = CType(row, dsActivite.ACTIVITERow)

                ' Alimente la liste des opérations.
                Me.lst_Operation.DisplayMember = "Affichage"
                Me.lst_Operation.ValueMember = "Valeur"
                Me.lst_Operation.Items.Add(New cboItem(oActivite.LIB_ACTIVITE, oActivite.COD_ACTIVITE))

            Next

            If Me.lst_Operation.Items.Count > 0 Then Me.lst_Operation.SelectedIndex = 0

        End If
    End Sub

#End Region

#Region " M a c h i n e s   c o m p a t i b l e s "

    ''' <summary>
    ''' Clears and rebuilds the tree from the activity manager's loaded records. Each family node's
    ''' Tag holds its family row. Each machine node's Tag holds the resource record and its Name
    ''' holds the resource code, which the lookup in Formulaire_Configurer relies on. Every machine
    ''' row is scanned once per family, so a row whose family ID matches no family never appears.
    ''' </summary>
    Private Sub f_Charger_Liste_Machines_Compatible()

        Dim oclaRessource As New claAppGestionRessource(Me._oBag, Me._oPlanning)
        Dim oNodeMachine As TreeNode

        ' Nettoyage du Tree View.
        Me.trv_Machines_Compatibles.Nodes.Clear()
        Me.trv_Machines_Compatibles.TreeViewNodeSorter = New RessourceNodeSorter

        Dim oNodeFamille As TreeNode

        For Each oRowFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow In Me._oclaActivite.ActiviteFamille.Enregistrements

            oNodeFamille = New TreeNode(oRowFamille.LIB_ACTIVITE_FAMILLE_RESSOURCE)
            oNodeFamille.Tag = oRowFamille
            Me.trv_Machines_Compatibles.Nodes.Add(oNodeFamille)

            For Each LigneMachine As dsActiviteRessource.ACTIVITE_RESSOURCERow In Me._oclaActivite.ActiviteRessource.Enregistrements

                If LigneMachine.ID_ACTIVITE_FAMILLE_RESSOURCE = oRowFamille.ID_ACTIVITE_FAMILLE_RESSOURCE Then

                    ' The result of Charger is not checked here; Enregistrement is read right
                    ' after it.
                    oclaRessource.Charger(LigneMachine.COD_RESSOURCE)

                    oNodeMachine = New TreeNode(oclaRessource.Enregistrement.LIB_RESSOURCE)
                    oNodeMachine.Tag = oclaRessource.Enregistrement
                    oNodeMachine.Name = LigneMachine.COD_RESSOURCE
                    oNodeFamille.Nodes.Add(oNodeMachine)

                    ' Unloading after each machine lets the same manager be reused to load the
                    ' next resource.
                    oclaRessource.Decharger()

                End If
            Next

            ' Déroule toujours l' arbre..
            oNodeFamille.Expand()

        Next

        ' The first family is picked in record order, before Sort reorders the nodes using
        ' RessourceNodeSorter.
        If Me.trv_Machines_Compatibles.Nodes.Count > 0 Then Me.trv_Machines_Compatibles.SelectedNode = Me.trv_Machines_Compatibles.Nodes(0)

        Me.trv_Machines_Compatibles.Sort()

    End Sub


#End Region

End Class
