Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

''' <summary>
''' Base des listes de données : la grille montre la table _strMapping de _dsSource, filtrée par
''' _strFiltrePermanent et par la valeur _strFiltre de la colonne _strNomColonneFiltre, triée par
''' _strTri. Les colonnes (_tabListeColonnes) sont générées depuis la table puis ajustées par la
''' liste dérivée ; chaque élément est repéré par son code (_NomColonneCode, position
''' _IdxColonneCode dans la grille). La barre d'outils ajoute aux actions de frmListeRoot les
''' couleurs, le choix des colonnes, la recherche des tâches et les références (listes liées).
''' </summary>
Partial Public Class frmAdvListeRoot

#Region "Déclarations"
    ' Table de la liste dans _dsSource, et son nom en clair
    Protected _strMapping As String = String.Empty
    Protected _strNomClairTable As String = String.Empty
    Protected _dsSource As DataSet
    ' Colonnes de la liste, dans l'ordre de la grille
    Protected _tabListeColonnes As claListeColonnes
    ' Position de la colonne couleur dans la grille, -1 sans colonne couleur
    Protected _ColumnIdx_Couleur As Integer = -1
    ' Colonne du code des éléments : position dans la grille et nom
    Protected _IdxColonneCode As Integer = 0
    Protected _NomColonneCode As String = String.Empty
    ' Tri et filtres de la vue
    Protected _strTri As String = String.Empty
    Protected _strFiltrePermanent As String = String.Empty
    Protected _strNomColonneFiltre As String = String.Empty
    Protected _strFiltre As String = String.Empty
    ' Éléments inactifs : colonne booléenne qui les repère
    Protected _blnGestionInactif As Boolean = False
    Protected _strMappingInactif As String = String.Empty
    ' Boutons d'ordre et de suppression
    Protected _blnAfficheBoutonOrdre As Boolean = False
    Protected _blnAfficheBoutonSupprimer As Boolean = True
    ' Liste en consultation, ouverte comme sélecteur
    Protected _blnModeConsultation As Boolean = False
    Protected _blnModeSelection As Boolean = False
    ' Une suppression, un changement d'ordre ont eu lieu
    Protected _blnSuppression As Boolean = False
    Protected _blnChangementOrdre As Boolean = False
    ' Vrai une fois la liste configurée
    Protected _blnFormulaireCharger As Boolean = False
    ' Emplacement du registre où la liste garde ses colonnes
    Protected _eChapitreSauvegarde As eChapitreSysRegistre
    Protected _eSousChapitreSauvegarde As eSousChapitreSysRegistre_General
    Protected _eCleSauvegarde As eCleSysRegistre_Liste_Colonnes

    Private _blnSauvegardeColonnes As Boolean = False
    Private _blnAfficheBoutonColonnes As Boolean = True
    Private _blnAfficheBoutonCouleur As Boolean = True
    Private _blnAfficheBoutonRechercheTaches As Boolean = True

    ' Préfixe du nom des entrées de menu des références
    Private Const cst_PREFIXE_REFERENCE As String = "ts_pop_ref_"
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub
#End Region

#Region "Propriétés"
    Public Property Affiche_Bouton_Colonnes() As Boolean
        Get
            Return _blnAfficheBoutonColonnes
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheBoutonColonnes = value
            ts_btn_Colonnes.Visible = value
        End Set
    End Property

    Public Property Affiche_Bouton_Couleur() As Boolean
        Get
            Return _blnAfficheBoutonCouleur
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheBoutonCouleur = value
            ts_btn_Couleur.Visible = value
        End Set
    End Property

    Public Property Affiche_Bouton_Recherche_Taches() As Boolean
        Get
            Return _blnAfficheBoutonRechercheTaches
        End Get
        Set(ByVal value As Boolean)
            _blnAfficheBoutonRechercheTaches = value
            ts_btn_Recherche_Taches.Visible = value
            ts_pop_Recherche_Taches.Visible = value
            ts_pop_sep_taches.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Liste ouverte comme sélecteur : Sélectionner (ou le double clic) choisit l'élément courant
    ''' et ferme la liste sur OK.
    ''' </summary>
    Public Property Mode_Selection() As Boolean
        Get
            Return _blnModeSelection
        End Get
        Set(ByVal value As Boolean)
            _blnModeSelection = value
        End Set
    End Property

    ''' <summary>Valeur de filtre de la colonne Colonne_Filtrage.</summary>
    Public Property Filtre() As String
        Get
            Return _strFiltre
        End Get
        Set(ByVal value As String)
            _strFiltre = value
        End Set
    End Property

    ''' <summary>Colonne filtrée par la valeur Filtre.</summary>
    Public Property Colonne_Filtrage() As String
        Get
            Return _strNomColonneFiltre
        End Get
        Set(ByVal value As String)
            _strNomColonneFiltre = value
        End Set
    End Property

    ''' <summary>Table source de la liste, Nothing si absente.</summary>
    Protected ReadOnly Property Table_Source() As DataTable
        Get
            If _dsSource Is Nothing OrElse String.IsNullOrEmpty(_strMapping) Then Return Nothing
            If Not _dsSource.Tables.Contains(_strMapping) Then Return Nothing
            Return _dsSource.Tables(_strMapping)
        End Get
    End Property
#End Region

#Region "Formulaire"
    ''' <summary>
    ''' Génère les colonnes, les références et les actions de la liste, puis ses libellés. Les
    ''' champs protégés doivent être renseignés avant l'appel.
    ''' </summary>
    Public Overridable Function Formulaire_Initialiser() As Boolean
        ts_btn_Liste_Up.Visible = _blnAfficheBoutonOrdre
        ts_btn_Liste_Down.Visible = _blnAfficheBoutonOrdre
        ts_btn_Liste_Supprimer.Visible = _blnAfficheBoutonSupprimer
        ts_pop_Liste_Supprimer.Visible = _blnAfficheBoutonSupprimer

        ' Une liste sans sa table (entité non encore choisie...) génère ses colonnes à la
        ' configuration
        Formulaire_Generer_ListeChamp()
        Formulaire_Generer_Reference()
        Formulaire_Generer_Action()
        Formulaire_Localiser()
        Return True
    End Function

    ''' <summary>
    ''' Construit la grille et charge la liste dans le mode demandé.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        If p_Mode = eModeSaisie.Consultation Then _blnModeConsultation = True
        If Not MyBase.Formulaire_Configurer(p_Mode) Then Return False

        btn_Selectionner.Visible = _blnModeSelection
        ts_btn_Liste_Up.Visible = _blnAfficheBoutonOrdre
        ts_btn_Liste_Down.Visible = _blnAfficheBoutonOrdre
        If _tabListeColonnes Is Nothing Then Formulaire_Generer_ListeChamp()
        If Not Formulaire_Initialiser_Grille() Then Return False
        If Not Formulaire_Charger_Grille() Then Return False
        If _blnModeConsultation Then Mode_Consultation()

        _blnFormulaireCharger = True
        Grille_Selection_Change()
        Return True
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        If _oLocal Is Nothing Then Exit Sub
        ts_btn_Couleur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0677", "Couleur")
        ts_pop_Couleur_Choisir.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Choisir la couleur...")
        ts_pop_Couleur_Aleatoire.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Couleurs aléatoires")
        ts_pop_Couleur_Reinitialiser.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Couleurs par défaut")
        ts_btn_Colonnes.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Colonnes")
        ts_btn_Recherche_Taches.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1054", "Tâches")
        ts_btn_Recherche_Taches.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Rechercher les tâches de l'élément")
        ts_pop_Recherche_Taches.Text = ts_btn_Recherche_Taches.ToolTipText
        btn_Selectionner.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2556", "Sélectionner")
        If _strNomClairTable.Length > 0 AndAlso Me.Text.Length = 0 Then Me.Text = _strNomClairTable
    End Sub

    ''' <summary>
    ''' Colonnes de la liste : une par colonne de la table source, masquées, dans l'ordre de la
    ''' table. Faux sans table source.
    ''' </summary>
    Protected Overridable Function Formulaire_Generer_ListeChamp() As Boolean
        _tabListeColonnes = New claListeColonnes(Table_Source)
        Return Table_Source IsNot Nothing
    End Function

    ''' <summary>
    ''' Références de la liste (Formulaire_Ajoute_Reference) : la barre les sépare des actions
    ''' quand il y en a.
    ''' </summary>
    Protected Overridable Function Formulaire_Generer_Reference() As Boolean
        Dim l_blnReferences As Boolean = False

        For Each l_oItem As ToolStripItem In ts_bar_Liste.Items
            If TypeOf l_oItem.Tag Is MethodInvoker Then l_blnReferences = True
        Next
        ts_sep_Liste_Actions.Visible = l_blnReferences OrElse _blnAfficheBoutonCouleur OrElse _blnAfficheBoutonColonnes
        Return True
    End Function

    ''' <summary>
    ''' Actions de la liste : les actions de couleur sont reprises dans le menu contextuel.
    ''' </summary>
    Protected Overridable Function Formulaire_Generer_Action() As Boolean
        If _blnAfficheBoutonCouleur AndAlso Not ts_popr_Liste.Items.ContainsKey("ts_pop_Couleur") Then
            Dim l_oMenu As New ToolStripMenuItem(ts_btn_Couleur.Text, ts_btn_Couleur.Image)

            l_oMenu.Name = "ts_pop_Couleur"
            l_oMenu.DropDownItems.Add(ts_pop_Couleur_Choisir.Text, Nothing, AddressOf ts_pop_Couleur_Choisir_Click)
            l_oMenu.DropDownItems.Add(ts_pop_Couleur_Aleatoire.Text, Nothing, AddressOf ts_pop_Couleur_Aleatoire_Click)
            l_oMenu.DropDownItems.Add(ts_pop_Couleur_Reinitialiser.Text, Nothing, AddressOf ts_pop_Couleur_Reinitialiser_Click)
            ts_popr_Liste.Items.Insert(ts_popr_Liste.Items.IndexOf(ts_pop_sep_taches), l_oMenu)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Ajoute une référence : un bouton de la barre et une entrée du menu contextuel
    ''' ("ts_pop_ref_" &amp; texte) qui lancent p_Action sur l'élément courant.
    ''' </summary>
    Protected Sub Formulaire_Ajoute_Reference(ByVal p_strTexte As String, ByVal p_oImage As Image, ByVal p_Action As MethodInvoker)
        If ts_popr_Liste.Items.ContainsKey(cst_PREFIXE_REFERENCE & p_strTexte) Then Exit Sub

        Dim l_oBouton As New ToolStripButton(p_strTexte, p_oImage, AddressOf f_Reference_Click)
        l_oBouton.Tag = p_Action
        l_oBouton.Alignment = ToolStripItemAlignment.Right
        ' En tête de la barre : les listes cherchent leurs références parmi ses boutons
        ts_bar_Liste.Items.Insert(0, l_oBouton)

        Dim l_oMenu As New ToolStripMenuItem(p_strTexte, p_oImage, AddressOf f_Reference_Click)
        l_oMenu.Name = cst_PREFIXE_REFERENCE & p_strTexte
        l_oMenu.Tag = p_Action
        ts_popr_Liste.Items.Add(l_oMenu)
        ts_sep_Liste_Actions.Visible = True
    End Sub

    ''' <summary>
    ''' Style de grille des colonnes : toutes les colonnes y figurent dans leur ordre (une colonne
    ''' masquée a une largeur nulle) pour que la position d'une colonne dans la liste soit sa
    ''' position dans la grille.
    ''' </summary>
    Protected Function Formulaire_Initialiser_Grille() As Boolean
        Dim l_oTable As DataTable = Table_Source
        If l_oTable Is Nothing OrElse _tabListeColonnes Is Nothing Then Return False

        Dim l_oStyle As New DataGridTableStyle
        Dim l_intPosition As Integer = 0

        l_oStyle.MappingName = l_oTable.TableName
        l_oStyle.GridLineStyle = DataGridLineStyle.None
        l_oStyle.RowHeadersVisible = False
        l_oStyle.AllowSorting = True
        l_oStyle.ReadOnly = True
        For Each l_oColonne As Colonne In _tabListeColonnes
            ' Une colonne sans colonne de table (filtre par relation) ne se montre pas
            If Not l_oTable.Columns.Contains(l_oColonne.Mapping) Then Continue For
            ' Une colonne non proposée dont une colonne de relation montre la place n'y figure pas
            If Not l_oColonne.blnVisualisable AndAlso f_Mapping_Repris(l_oColonne) Then Continue For
            l_oStyle.GridColumnStyles.Add(f_Creer_Colonne_Grille(l_oColonne, l_intPosition))
            l_intPosition += 1
        Next

        gri_Liste.TableStyles.Clear()
        gri_Liste.TableStyles.Add(l_oStyle)
        gri_Liste.CalcAutosize()
        Return True
    End Function

    ' Vrai si une autre colonne de la liste montre la même colonne de la table
    Private Function f_Mapping_Repris(ByVal p_oColonne As Colonne) As Boolean
        For Each l_oAutre As Colonne In _tabListeColonnes
            If l_oAutre IsNot p_oColonne AndAlso l_oAutre.Mapping = p_oColonne.Mapping Then Return True
        Next
        Return False
    End Function

    ' Colonne de grille d'une colonne de la liste
    Private Function f_Creer_Colonne_Grille(ByVal p_oColonne As Colonne, ByVal p_intPosition As Integer) As VSDataGridTextBoxColumn
        Dim l_oColonne As VSDataGridTextBoxColumn

        If p_oColonne.blnColonneRelation AndAlso p_oColonne.datColonneRelation IsNot Nothing Then
            l_oColonne = New VSDataGridJoinTextBoxColumn(p_intPosition, p_oColonne.strNomRelation, p_oColonne.datColonneRelation)
        Else
            l_oColonne = New VSDataGridTextBoxColumn(p_intPosition)
        End If
        With l_oColonne
            .MappingName = p_oColonne.Mapping
            .HeaderText = p_oColonne.strTitre
            .ReadOnly = Not p_oColonne.blnModifiable
            .ZeroValue = p_oColonne.ZeroValue
            .FilterVisible = p_oColonne.blnFiltreVisible AndAlso p_oColonne.blnVisible
            If p_oColonne.StringFormat IsNot Nothing AndAlso p_oColonne.StringFormat.Length > 0 Then .Format = p_oColonne.StringFormat
            .ColumnType = f_Type_Colonne(p_oColonne.typType)
            If p_oColonne.blnVisible Then
                .Width = p_oColonne.intWidth
                .Autosize = p_oColonne.blnAutoSize
            Else
                .Width = 0
            End If
        End With
        AddHandler l_oColonne.CellFormat, AddressOf Grille_FormatterCellules
        AddHandler l_oColonne.WidthChanged, AddressOf f_Colonne_Largeur_Changee
        Return l_oColonne
    End Function

    ' Type d'affichage d'une colonne selon le type de ses valeurs
    Private Shared Function f_Type_Colonne(ByVal p_oType As Type) As eTextBoxColumnType
        If p_oType Is Nothing Then Return eTextBoxColumnType.Texte
        Select Case Type.GetTypeCode(p_oType)
            Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte
                Return eTextBoxColumnType.Entier
            Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single
                Return eTextBoxColumnType.Numeric
            Case TypeCode.DateTime
                Return eTextBoxColumnType.Date
            Case TypeCode.Boolean
                Return eTextBoxColumnType.ColBool
            Case Else
                Return eTextBoxColumnType.Texte
        End Select
    End Function

    ''' <summary>
    ''' Construit la vue de la liste (filtres et tri) et la lie à la grille ; avec p_blnRefresh,
    ''' la barre d'état est mise à jour et la première ligne sélectionnée.
    ''' </summary>
    Public Overridable Function Formulaire_Charger_Grille(Optional ByVal p_blnRefresh As Boolean = True) As Boolean
        Dim l_oTable As DataTable = Table_Source
        If l_oTable Is Nothing Then Return False

        Dim l_strFiltre As String = If(_strFiltrePermanent, String.Empty)
        If Not String.IsNullOrEmpty(_strNomColonneFiltre) AndAlso Not String.IsNullOrEmpty(_strFiltre) _
           AndAlso l_oTable.Columns.Contains(_strNomColonneFiltre) Then
            SqlTools.addAnd(l_strFiltre, _strNomColonneFiltre & " = " & SqlTools.PrepareString(_strFiltre))
        End If

        _dv_Liste = New DataView(l_oTable, l_strFiltre, If(_strTri, String.Empty), DataViewRowState.CurrentRows)
        gri_Liste.DataSource = _dv_Liste
        gri_Liste.DataMember = ""
        grf_Liste.DataGrid = gri_Liste
        f_Appliquer_Filtre_Grille()

        If p_blnRefresh Then
            Formulaire_Raffraichir_Barre_Status()
            If _dv_Liste.Count > 0 Then gri_Liste.Select(0)
            Grille_Selection_Change()
        End If
        Return True
    End Function

    Public Overrides Sub Formulaire_Raffraichir_Liste()
        Formulaire_Raffraichir_Liste(Nothing)
    End Sub

    ''' <summary>
    ''' Recharge la liste et resélectionne l'élément p_Code (l'élément courant si Nothing).
    ''' </summary>
    Public Overridable Overloads Sub Formulaire_Raffraichir_Liste(ByVal p_Code As Object)
        Dim l_strCode As String = If(p_Code Is Nothing, Grille_Get_Code_Courant(), CStr(p_Code))

        If Not Formulaire_Charger_Grille() Then Exit Sub
        If l_strCode.Length > 0 Then Grille_Selectionner_Code(l_strCode)
    End Sub

    ''' <summary>
    ''' Barre d'état : nombre d'éléments de la liste et filtre appliqué.
    ''' </summary>
    Protected Sub Formulaire_Raffraichir_Barre_Status()
        f_Afficher_Nombre_Elements()
        If grf_Liste.Filter IsNot Nothing AndAlso grf_Liste.Filter.Length > 0 Then
            bar_Status_pan_1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Liste filtrée")
        Else
            bar_Status_pan_1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Liste en consultation : seules la consultation des éléments et les références restent ; les
    ''' éléments s'ouvrent dans le mode de la liste (la liste des calendriers, en consultation par
    ''' construction, ouvre un calendrier en modification quand le planning l'est).
    ''' </summary>
    Protected Sub Mode_Consultation()
        _blnModeConsultation = True
        For Each l_oItem As ToolStripItem In New ToolStripItem() {ts_btn_Liste_Nouveau, ts_btn_Liste_Dupliquer, ts_btn_Liste_Supprimer, _
                                                                  ts_pop_Liste_Nouveau, ts_pop_Liste_Dupliquer, ts_pop_Liste_Supprimer, _
                                                                  ts_btn_Liste_Up, ts_btn_Liste_Down, ts_btn_Couleur}
            l_oItem.Visible = False
        Next
        If ts_popr_Liste.Items.ContainsKey("ts_pop_Couleur") Then ts_popr_Liste.Items("ts_pop_Couleur").Visible = False
        If _oLocal IsNot Nothing Then
            ts_btn_Liste_Modifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1474", "Consulter")
            ts_pop_Liste_Modifier.Text = ts_btn_Liste_Modifier.Text
        End If
    End Sub
#End Region

#Region "Colonnes enregistrées"
    ''' <summary>
    ''' Reprend la visibilité des colonnes enregistrée au registre du planning (_eChapitreSauvegarde,
    ''' _eSousChapitreSauvegarde, _eCleSauvegarde) : un booléen par colonne proposée, dans l'ordre de
    ''' la liste ; la liste l'y écrit à sa fermeture.
    ''' </summary>
    Protected Sub f_Lecture_Colonne_Registre()
        _blnSauvegardeColonnes = True
        If _tabListeColonnes Is Nothing OrElse _oPlanning Is Nothing Then Exit Sub

        Dim l_tabVisibles() As Boolean = TryCast(_oPlanning.SysRegistre.Get_Valeur_Registre(_eChapitreSauvegarde, _eSousChapitreSauvegarde, _eCleSauvegarde), Boolean())
        If l_tabVisibles Is Nothing Then Exit Sub

        Dim l_intIdx As Integer = 0
        For Each l_oColonne As Colonne In _tabListeColonnes
            If Not l_oColonne.blnVisualisable Then Continue For
            If l_intIdx >= l_tabVisibles.Length Then Exit For
            l_oColonne.blnVisible = l_tabVisibles(l_intIdx)
            l_intIdx += 1
        Next
    End Sub

    ' Écrit la visibilité des colonnes au registre du planning
    Private Sub f_Ecriture_Colonne_Registre()
        Dim l_colVisibles As New List(Of Boolean)

        For Each l_oColonne As Colonne In _tabListeColonnes
            If l_oColonne.blnVisualisable Then l_colVisibles.Add(l_oColonne.blnVisible)
        Next
        _oPlanning.SysRegistre.Set_Valeur_Registre(_eChapitreSauvegarde, _eSousChapitreSauvegarde, _eCleSauvegarde, l_colVisibles.ToArray)
    End Sub

    ' Une colonne redimensionnée garde sa nouvelle largeur
    Private Sub f_Colonne_Largeur_Changee(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_oStyle As DataGridColumnStyle = CType(sender, DataGridColumnStyle)
        If _tabListeColonnes Is Nothing OrElse l_oStyle.Width <= 0 Then Exit Sub

        For Each l_oColonne As Colonne In _tabListeColonnes
            If l_oColonne.Mapping = l_oStyle.MappingName AndAlso l_oColonne.blnVisible Then l_oColonne.intWidth = l_oStyle.Width
        Next
    End Sub
#End Region

#Region "Types des zones paramétrables"
    ''' <summary>
    ''' Type des valeurs d'une zone paramétrable, d'après le nom de son type de zone.
    ''' </summary>
    Protected Function f_SetTypeZone(ByVal p_eType As eNumTypeZone) As Type
        Dim l_strType As String = p_eType.ToString.ToUpper

        If l_strType.Contains("DATE") OrElse l_strType.Contains("HEURE") Then Return GetType(Date)
        If l_strType.Contains("ENTIER") Then Return GetType(Integer)
        If l_strType.Contains("NUM") OrElse l_strType.Contains("DECIMAL") Then Return GetType(Decimal)
        If l_strType.Contains("CASE") OrElse l_strType.Contains("BOOL") Then Return GetType(Boolean)
        Return GetType(String)
    End Function

    ''' <summary>
    ''' Format d'affichage des valeurs d'une zone paramétrable.
    ''' </summary>
    Protected Function f_SetFormatZone(ByVal p_eType As eNumTypeZone) As String
        Dim l_oType As Type = f_SetTypeZone(p_eType)

        If l_oType Is GetType(Date) Then
            If p_eType.ToString.ToUpper.Contains("HEURE") Then Return "dd/MM/yyyy HH:mm"
            Return "dd/MM/yyyy"
        End If
        If l_oType Is GetType(Decimal) Then Return "#,##0.##"
        If l_oType Is GetType(Integer) Then Return "#,##0"
        Return String.Empty
    End Function
#End Region

#Region "Grille"
    ''' <summary>
    ''' Code de l'élément courant ("" sans élément courant).
    ''' </summary>
    Protected Function Grille_Get_Code_Courant() As String
        Dim l_intLigne As Integer = Ligne_Courante
        If l_intLigne < 0 Then Return String.Empty

        Dim l_oValeur As Object
        If _NomColonneCode.Length > 0 AndAlso _dv_Liste.Table.Columns.Contains(_NomColonneCode) Then
            l_oValeur = _dv_Liste(l_intLigne)(_NomColonneCode)
        Else
            l_oValeur = gri_Liste(l_intLigne, _IdxColonneCode)
        End If
        If l_oValeur Is Nothing OrElse IsDBNull(l_oValeur) Then Return String.Empty
        Return CStr(l_oValeur)
    End Function

    ''' <summary>
    ''' Rend courant l'élément de code p_strCode.
    ''' </summary>
    Protected Sub Grille_Selectionner_Code(ByVal p_strCode As String)
        If _dv_Liste Is Nothing OrElse _NomColonneCode.Length = 0 Then Exit Sub
        If Not _dv_Liste.Table.Columns.Contains(_NomColonneCode) Then Exit Sub

        For l_intIdx As Integer = 0 To _dv_Liste.Count - 1
            If _dv_Liste(l_intIdx)(_NomColonneCode).ToString = p_strCode Then
                f_Selectionner_Ligne(_dv_Liste(l_intIdx).Row)
                Grille_Selection_Change()
                Exit Sub
            End If
        Next
    End Sub

    Protected Overrides Sub Grille_Selection_Changed()
        Grille_Selection_Change()
    End Sub

    ''' <summary>
    ''' L'élément courant a changé : boutons et références suivent la ligne courante.
    ''' </summary>
    Protected Overridable Sub Grille_Selection_Change()
        Dim l_blnLigne As Boolean = (Ligne_Courante >= 0)

        f_Actualiser_Boutons()
        If _blnModeConsultation Then
            ts_btn_Liste_Modifier.Enabled = l_blnLigne
            ts_pop_Liste_Modifier.Enabled = l_blnLigne
        End If
        For Each l_oItem As ToolStripItem In ts_bar_Liste.Items
            If TypeOf l_oItem.Tag Is MethodInvoker Then l_oItem.Enabled = l_blnLigne
        Next
        For Each l_oItem As ToolStripItem In ts_popr_Liste.Items
            If TypeOf l_oItem.Tag Is MethodInvoker Then l_oItem.Enabled = l_blnLigne
        Next
        ts_btn_Recherche_Taches.Enabled = l_blnLigne
        ts_pop_Recherche_Taches.Enabled = l_blnLigne
        ts_pop_Couleur_Choisir.Enabled = l_blnLigne
        btn_Selectionner.Enabled = l_blnLigne
    End Sub

    ''' <summary>
    ''' Couleurs d'une cellule : sélection, colonne couleur peinte de la couleur de l'élément (sa
    ''' valeur cachée si la colonne ne la montre pas), éléments inactifs en gris.
    ''' </summary>
    Protected Overridable Sub Grille_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
        If _dv_Liste Is Nothing OrElse e.Row < 0 OrElse e.Row >= _dv_Liste.Count Then Exit Sub

        If e.Column = _ColumnIdx_Couleur Then
            Dim l_oValeur As Object = gri_Liste(e.Row, e.Column)
            If l_oValeur IsNot Nothing AndAlso Not IsDBNull(l_oValeur) AndAlso IsNumeric(l_oValeur) Then
                Dim l_oPinceau As New SolidBrush(Color.FromArgb(CInt(l_oValeur)))
                e.BackBrush = l_oPinceau
                If Not f_Valeur_Couleur_Visible() Then e.ForeBrush = l_oPinceau
            End If
        ElseIf _blnGestionInactif AndAlso _strMappingInactif.Length > 0 AndAlso _dv_Liste.Table.Columns.Contains(_strMappingInactif) Then
            Dim l_oActif As Object = _dv_Liste(e.Row)(_strMappingInactif)
            If Not IsDBNull(l_oActif) AndAlso Not CBool(l_oActif) Then e.ForeBrush = Brushes.Gray
        End If
    End Sub

    ' La colonne couleur montre-t-elle sa valeur ?
    Private Function f_Valeur_Couleur_Visible() As Boolean
        If _tabListeColonnes Is Nothing OrElse gri_Liste.TableStyles.Count = 0 Then Return True
        Dim l_oStyles As GridColumnStylesCollection = gri_Liste.TableStyles(0).GridColumnStyles
        If _ColumnIdx_Couleur >= l_oStyles.Count Then Return True
        Dim l_strMapping As String = l_oStyles(_ColumnIdx_Couleur).MappingName

        For Each l_oColonne As Colonne In _tabListeColonnes
            If l_oColonne.Mapping = l_strMapping Then Return l_oColonne.blnValeurVisible
        Next
        Return True
    End Function

    ' Filtre de la barre de filtre ajouté au filtre de la vue
    Private Sub f_Appliquer_Filtre_Grille()
        If _dv_Liste Is Nothing Then Exit Sub

        Dim l_strFiltre As String = If(_strFiltrePermanent, String.Empty)
        If Not String.IsNullOrEmpty(_strNomColonneFiltre) AndAlso Not String.IsNullOrEmpty(_strFiltre) _
           AndAlso _dv_Liste.Table.Columns.Contains(_strNomColonneFiltre) Then
            SqlTools.addAnd(l_strFiltre, _strNomColonneFiltre & " = " & SqlTools.PrepareString(_strFiltre))
        End If
        If Not grf_Liste.SyntaxError Then SqlTools.addAnd(l_strFiltre, grf_Liste.Filter)
        Try
            _dv_Liste.Table.CaseSensitive = False
            _dv_Liste.RowFilter = l_strFiltre
        Catch
            ' Expression de filtre refusée par la vue : le filtre de la barre est ignoré
            _dv_Liste.RowFilter = If(_strFiltrePermanent, String.Empty)
        End Try
    End Sub
#End Region

#Region "Actions"
    ''' <summary>
    ''' Modification (ou duplication) de l'élément p_Code. En mode sélection, l'élément est choisi
    ''' et la liste se ferme sur OK.
    ''' </summary>
    Protected Overridable Overloads Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        If _blnModeSelection AndAlso Not p_Dupliquer Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        MyBase.Action_Modifier(p_Dupliquer)
    End Sub

    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean)
        If Ligne_Courante < 0 Then Exit Sub
        Action_Modifier(p_Dupliquer, Grille_Get_Code_Courant())
    End Sub

    ''' <summary>
    ''' Suppression de l'élément p_Code après confirmation.
    ''' </summary>
    Protected Overridable Overloads Sub Action_Supprimer(ByVal p_Code As Object)
        Dim l_oTable As DataTable = Table_Source
        If l_oTable Is Nothing OrElse Not l_oTable.Columns.Contains(_NomColonneCode) Then Exit Sub

        If MessageBox.Show(Me, _oLocal.GetText(My.Resources.ID_RES, "_#0000", "Voulez-vous supprimer l'élément sélectionné ?"), _
                           If(_strNomClairTable.Length > 0, _strNomClairTable, Me.Text), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        For Each l_oRow As DataRow In l_oTable.Select(_NomColonneCode & " = " & SqlTools.PrepareString(CStr(p_Code)))
            l_oRow.Delete()
            _blnSuppression = True
            _SaisieEnregistree = True
        Next
    End Sub

    Protected Overrides Sub Action_Supprimer()
        If Ligne_Courante < 0 Then Exit Sub
        _blnSuppression = False
        Action_Supprimer(Grille_Get_Code_Courant())
        If _blnSuppression Then Formulaire_Raffraichir_Liste(Nothing)
    End Sub

    Protected Overrides Sub Action_Deplacer(ByVal p_intSens As Integer)
        MyBase.Action_Deplacer(p_intSens)
        _blnChangementOrdre = True
    End Sub

    ''' <summary>
    ''' Couleurs des éléments de la liste (colonne COULEUR de la table) : couleur choisie pour
    ''' l'élément courant, couleurs aléatoires de la palette ou couleur par défaut pour tous.
    ''' </summary>
    Protected Overridable Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As eTypeActionCouleur)
        Dim l_oTable As DataTable = Table_Source
        If _dv_Liste Is Nothing OrElse l_oTable Is Nothing OrElse Not l_oTable.Columns.Contains("COULEUR") Then Exit Sub
        Dim l_oPalette As New claPaletteDP

        Select Case eTypeActionCouleur
            Case eTypeActionCouleur.Choisir
                If Ligne_Courante < 0 Then Exit Sub
                Dim l_oLigne As DataRowView = _dv_Liste(Ligne_Courante)
                Dim l_oPicker As New frmColorPicker
                l_oPicker.Formulaire_Configurer(l_oPalette, Color.FromArgb(CInt(If(IsDBNull(l_oLigne("COULEUR")), Color.White.ToArgb, l_oLigne("COULEUR")))))
                If l_oPicker.ShowDialog(Me) = DialogResult.OK Then l_oLigne("COULEUR") = l_oPicker.CouleurChoisie.ToArgb
                l_oPicker.Dispose()
            Case eTypeActionCouleur.Aleatoire
                For Each l_oLigne As DataRowView In _dv_Liste
                    l_oLigne("COULEUR") = l_oPalette.GetCouleurEloignee.ARGB
                Next
            Case eTypeActionCouleur.Reinitialiser
                For Each l_oLigne As DataRowView In _dv_Liste
                    l_oLigne("COULEUR") = l_oPalette.CouleurDefaut.ARGB
                Next
        End Select
        _SaisieEnregistree = True
    End Sub

    ''' <summary>
    ''' Recherche des tâches qui utilisent l'élément courant (zone code de la table).
    ''' </summary>
    Protected Overridable Sub Action_Rechercher_Taches()
        If Ligne_Courante < 0 Then Exit Sub
        frmMain.DefInstance.Action_Rechercher_Taches(New claZoneDonnee("COD", _strMapping.ToUpper), Grille_Get_Code_Courant())
    End Sub
#End Region

#Region "Evènements"
    Private Sub f_Reference_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_Action As MethodInvoker = TryCast(CType(sender, ToolStripItem).Tag, MethodInvoker)
        If l_Action IsNot Nothing AndAlso Ligne_Courante >= 0 Then l_Action.Invoke()
    End Sub

    Private Sub gri_Liste_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_Liste.DoubleClick
        If Ligne_Courante < 0 Then Exit Sub
        Action_Modifier(False)
    End Sub

    Private Sub grf_Liste_FilterChanged() Handles grf_Liste.FilterChanged
        If Not _blnFormulaireCharger Then Exit Sub
        f_Appliquer_Filtre_Grille()
        Formulaire_Raffraichir_Barre_Status()
        Grille_Selection_Change()
    End Sub

    Private Sub btn_Selectionner_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Selectionner.Click
        If Ligne_Courante < 0 Then Exit Sub
        Action_Modifier(False, Grille_Get_Code_Courant())
    End Sub

    Private Sub ts_btn_Recherche_Taches_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Recherche_Taches.Click, ts_pop_Recherche_Taches.Click
        Action_Rechercher_Taches()
    End Sub

    Private Sub ts_pop_Couleur_Choisir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_pop_Couleur_Choisir.Click
        Action_Gestion_Couleur(eTypeActionCouleur.Choisir)
        gri_Liste.Refresh()
    End Sub

    Private Sub ts_pop_Couleur_Aleatoire_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_pop_Couleur_Aleatoire.Click
        Action_Gestion_Couleur(eTypeActionCouleur.Aleatoire)
        gri_Liste.Refresh()
    End Sub

    Private Sub ts_pop_Couleur_Reinitialiser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ts_pop_Couleur_Reinitialiser.Click
        Action_Gestion_Couleur(eTypeActionCouleur.Reinitialiser)
        gri_Liste.Refresh()
    End Sub

    ' Choix des colonnes : une entrée cochée par colonne proposée
    Private Sub ts_btn_Colonnes_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles ts_btn_Colonnes.DropDownOpening
        ts_btn_Colonnes.DropDownItems.Clear()
        If _tabListeColonnes Is Nothing Then Exit Sub
        For Each l_oColonne As Colonne In _tabListeColonnes
            If Not l_oColonne.blnVisualisable OrElse String.IsNullOrEmpty(l_oColonne.strTitre) Then Continue For
            Dim l_oEntree As New ToolStripMenuItem(l_oColonne.strTitre)
            l_oEntree.Checked = l_oColonne.blnVisible
            l_oEntree.Tag = l_oColonne
            AddHandler l_oEntree.Click, AddressOf f_Colonne_Click
            ts_btn_Colonnes.DropDownItems.Add(l_oEntree)
        Next
    End Sub

    Private Sub f_Colonne_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_oColonne As Colonne = CType(CType(sender, ToolStripMenuItem).Tag, Colonne)
        Dim l_strCode As String = Grille_Get_Code_Courant()

        l_oColonne.blnVisible = Not l_oColonne.blnVisible
        Formulaire_Initialiser_Grille()
        If l_strCode.Length > 0 Then Grille_Selectionner_Code(l_strCode)
    End Sub

    Private Sub frmAdvListeRoot_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If _blnSauvegardeColonnes AndAlso _tabListeColonnes IsNot Nothing AndAlso _oPlanning IsNot Nothing Then f_Ecriture_Colonne_Registre()
    End Sub
#End Region

End Class
