Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

Public Class frmListeReglageElementTech
    Inherits frmListeRoot

    Private _FiltreListe As String
    Private _ColumnName_Code As String
    Private _TableReglages As DataTable
    Private _Id_Activite As Integer
    Private _Cod_Ressource As String
    Private _Num_ElementTech As Integer
    Private _RowConfigElementTech As dsConfigElementTechnique0.CONFIG_ELEMENT_TECHNIQUERow

    Private _ColumnDureeReglage As String ''# DUREE_REGLAGE
    Private _ColumnTextDureeReglage As String ''# TEXT_DUREE_REGLAGE
    Private _ColumnCodElementTech As String ''# COD_ELEMENT_TECHNIQUE
    Private _ColumnLibElementTech As String ''# LIB_ELEMENT_TECHNIQUE

#Region "Initialisations"

    Sub New()
        InitializeComponent()
    End Sub

    Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)
        InitializeComponent()
    End Sub

#End Region

#Region "Formulaire "

    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_Id_Activite As Integer, ByVal p_Cod_Ressource As String, ByVal p_Num_ElementTech As Integer) As Boolean
        MyBase.Formulaire_Configurer(p_Mode)

        _Id_Activite = p_Id_Activite
        _Cod_Ressource = p_Cod_Ressource
        _Num_ElementTech = p_Num_ElementTech
        _RowConfigElementTech = _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.FindByNUM_ELEMENT_TECHNIQUE(_Num_ElementTech)

        ' Column names must be set before Formulaire_Liste_Charger, because the grid column styles
        ' map to them.
        _ColumnDureeReglage = "DUREE_REGLAGE"
        _ColumnTextDureeReglage = "TEXT_DUREE_REGLAGE"
        _ColumnCodElementTech = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.COD_ELEMENT_TECHNIQUEColumn.ColumnName
        _ColumnLibElementTech = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.LIB_ELEMENT_TECHNIQUEColumn.ColumnName

        _FiltreListe = ""

        grf_Liste.Visible = False

        Formulaire_Localiser()
        Formulaire_Liste_Charger()
        Formulaire_Raffraichir_Liste()

        Grille_Filtrer_Liste()

        ' Set last, so filter-row events raised during setup do not filter a half-built list.
        _FormulaireCharge = True

        Return True
    End Function

    ''#/**
    ''#* @cond PRIVATE
    ''#* @brief Mise à jour de la barre d'état avec le nombre de ligne de la vue
    ''#* @endcond PRIVATE
    ''#*/
    Private Sub Formulaire_Raffraichir_Barre_Status()
        ' "#,###" groups thousands, for example 1234 gives "1,234" with the separator of the
        ' current culture. Zero never reaches this format.
        If _dv_Liste.Count > 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2792", "%1 éléments trouvés", _dv_Liste.Count.ToString("#,###"))

        ElseIf _dv_Liste.Count = 1 Then
            bar_Status_pan_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2793", "1 élément trouvé")

        Else
            bar_Status_pan_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2794", "Aucun élément trouvé")
        End If

        ' The second pane is cleared on every refresh.
        bar_Status_pan_1.Text = ""

    End Sub

    ''#/**
    ''#* @cond PRIVATE
    ''#* @brief Localisation dynamique du module
    ''#* @endcond PRIVATE
    ''#*/
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        ts_btn_Liste_Modifier.ToolTipText = _oLocal.GetText(My.Resources.ID_RES, "_#2801", "Modifier le réglage")

    End Sub
#End Region

#Region "Chargement des Données"

    ''#/**
    ''#* @cond PRIVATE
    ''#* @brief Construction de la liste
    ''#* @endcond PRIVATE
    ''#*/
    Protected Overrides Sub Formulaire_Liste_Charger()
        Reglage_Init_Grille()
        Reglage_Charger_Liste()
        Reglage_Ajouter_MenusBoutons()
    End Sub


    Public Overrides Sub Formulaire_Raffraichir_Liste()
        Formulaire_Raffraichir_Barre_Status()
    End Sub

#End Region

#Region "Méthodes Privées de la liste d'une ressource"

    Private Sub Reglage_Init_Grille()
        Dim v_oTabStyles As New DataGridTableStyle()
        ' The upper bound is 1, so this holds two columns, indexes 0 and 1.
        Dim v_oTabColStyles(1) As VSDataGridTextBoxColumn '' Tableau qui recevra les colonnes

        ''#===== Ajout des colonnes à _oTabColStyles
        Dim i As Integer
        For i = 0 To v_oTabColStyles.GetUpperBound(0)
            v_oTabColStyles(i) = New VSDataGridTextBoxColumn(i)
            AddHandler v_oTabColStyles(i).CellFormat, AddressOf Grille_FormatterCellules
        Next i


        ''#===== Configuration de la grille
        gri_Liste.TableStyles.Add(v_oTabStyles)

        ''#===== Configuration du tableau des styles
        With v_oTabStyles
            .GridColumnStyles.AddRange(v_oTabColStyles)
            .GridLineStyle = DataGridLineStyle.None
            ' The style only applies when the bound table has this name.
            .MappingName = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.TableName
            .ReadOnly = True
            .RowHeadersVisible = False

            .AllowSorting = True ''#"TRI SUR CHAQUE CHAMP"
        End With

        ''#===== Configuration des colonnes de la grille
        ''#Colonne Element technique
        With v_oTabColStyles(0)
            ' Needs _RowConfigElementTech from Formulaire_Configurer; if no configuration row
            ' matches the element number, this is Nothing and reading the label fails.
            .HeaderText = _RowConfigElementTech.LABEL_ELEMENT_TECHNIQUE
            .MappingName = _ColumnLibElementTech
            .Width = 150
            .Autosize = True
        End With
        ''#Colonne durée de réglage
        With v_oTabColStyles(1)
            .HeaderText = _oLocal.GetText(My.Resources.ID_RES, "_#1582", "Durée de réglage")
            ' Binds the text column, not DUREE_REGLAGE itself.
            .MappingName = _ColumnTextDureeReglage
            .Width = 150
            .Autosize = False
        End With

        ' Runs after both columns are mapped; only the first column is autosized.
        gri_Liste.CalcAutosize()
    End Sub

    Private Sub Reglage_Ajouter_MenusBoutons()
        ''# Cache les menus/boutons inutiles
        ts_btn_Liste_Down.Visible = False
        ts_btn_Liste_Up.Visible = False

        ts_btn_Liste_Dupliquer.Visible = False

        ts_btn_Liste_Nouveau.Visible = False
        ts_btn_Liste_Supprimer.Visible = False
    End Sub

    Private Sub Reglage_Charger_Liste()
        Throw New Exception("Programme Modifié")
    End Sub

    Private Sub Grille_Filtrer_Liste()
        Dim v_strFiltre As String = ""
        Dim v_vs As String
        Dim v_bFiltreOk As Boolean = True '' passe à false si erreur de syntaxe

        Cursor = Cursors.WaitCursor

        ''# Décoche toutes les cases à cocher visibles
        gri_Liste.UnSelectAllRows()

        ''#===== Lecture des différents filtres de la ligne de filtre et concaténation avec les filtres extérieurs
        ''# Filtre permanant : Palette de filtrage d'état
        v_strFiltre = _FiltreListe

        ''#===== Ajout des filtres par colonne
        If v_bFiltreOk Then
            ' On a filter-row syntax error, the view is shown with no filter at all, including the
            ' permanent _FiltreListe part, and no message is shown.
            If grf_Liste.SyntaxError Then
                v_bFiltreOk = False
                _dv_Liste.RowFilter = ""

            Else
                SqlTools.addAnd(v_strFiltre, grf_Liste.Filter)
            End If
        End If

        If v_bFiltreOk Then
            Try
                ''#===== Configuration du filtre de DataView()
                _dv_Liste.Table.CaseSensitive = False
                _dv_Liste.RowFilter = v_strFiltre

                ''#==========
            Catch exp As Exception
                ' An expression the DataView rejects clears the filter, so the grid shows every
                ' row instead of keeping the previous filter.
                _dv_Liste.RowFilter = ""
                v_vs = _oLocal.GetText(My.Resources.ID_RES, "_#0986", "La syntaxe d'une des expressions de filtrage est incorrecte.")
                MsgBox(v_vs, MsgBoxStyle.Exclamation, Me.Text)
            End Try
        End If

        Formulaire_Raffraichir_Barre_Status()

        ''# Sélectionner la première ligne
        If _dv_Liste.Count > 0 Then gri_Liste.Select(0)

        Cursor = Cursors.Default
    End Sub

#End Region

#Region "Evènements"

    ''# Mettre en couleur les colonnes triées
    Private Sub Grille_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_Liste.SetRowBrushes(e)
    End Sub

    ''#/**
    ''#* @brief Ouverture en modification d’un élément, en double cliquant sur une ligne de la grille
    ''#*/
    Private Sub gri_Liste_DoubleClick(ByVal sender As Object, ByVal e As VSCellPositionEventArgs) Handles gri_Liste.DoubleClick
        Action_Modifier(False)
    End Sub


    ''#/**
    ''#* @brief Le filtrage sur une colonne a été modifié
    ''#*/
    Private Sub grf_Liste_FilterChanged() Handles grf_Liste.FilterChanged
        ' FilterChanged can fire while the form is still being set up; filtering waits until
        ' Formulaire_Configurer has set _FormulaireCharge, and that method runs the first filter
        ' itself.
        If _FormulaireCharge Then Grille_Filtrer_Liste()
    End Sub

#End Region

#Region "Actions"

    ''#/**
    ''#* @cond PRIVATE
    ''#* @brief Ouverture de la fiche
    ''#* @param p_Dupliquer : obsolete
    ''#* @endcond PRIVATE
    ''#*/
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean)
        Throw New Exception("Programme Modifié")

    End Sub

#End Region

End Class
