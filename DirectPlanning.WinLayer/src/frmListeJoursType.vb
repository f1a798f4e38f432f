' Lists the typical days of the JOUR_TYPE_OLD table whose CATEGORIE_JOUR_TYPE is 1, sorted by
' label, each with up to five time ranges. The base list form loads the grid, and this class lays
' out the columns, colours labels and sets the delete buttons. After every load, creation, edit or
' deletion, it blanks the times of inactive ranges. One shared business object is loaded and
' unloaded around each lookup, and its message requests are shown as message boxes. In selection
' mode, a caller can preselect a day through Code_Jour_Selectionner and read back the chosen code.
#Region "Imports"

Imports CalreVo.Controls

#End Region

Public Class frmListeJoursType

#Region "Declaration"
    ''' <summary>
    ''' Created only in Formulaire_Initialiser, so Cas_Emploi_Visible and Formulaire_Localiser need
    ''' that method to have run first.
    ''' </summary>
    Private WithEvents _tsEmploi As ToolStripItem
    ''' <summary>
    ''' Code of the chosen day. It is written by the property setter, by grid selection changes once
    ''' the form is loaded, and by Action_Modifier in selection mode.
    ''' </summary>
    Private _strJourSelection As String
    ''' <summary>
    ''' Shared by the formatting, selection, deletion and message code; each user calls Charger
    ''' before reading Enregistrement and then Decharger. WithEvents lets its Message and
    ''' Message_Court events reach the handlers at the end of this class.
    ''' </summary>
    Private WithEvents _ClaJourType As claAppGestionJourOld
    ''' <summary>
    ''' Becomes True after an edited day that is used in at least one week is saved; nothing in this
    ''' class sets it back to False.
    ''' </summary>
    Private _blnActualisePlanning As Boolean
#End Region

#Region "Constructeur"
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        MyBase.New(p_oBag, p_oPlanning)

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Pas de gestion des colonnes visibles
        _blnGestionInactif = False

        'On ne laisse pas VSDataGridPopupColonnes() gérer la colonne couleur
        _ColumnIdx_Couleur = -1

        ' The dataset comes from the planning object, so rows saved by the detail forms are the
        ' ones this grid shows.
        _dsSource = _oPlanning.dsCalendrier

        'Nom de la table principale
        _strMapping = "JOUR_TYPE_OLD"

        'Tri sur la colonne
        _strTri = "LIB_JOUR_TYPE"

        'Colonne sur laquelle on applique le filtre texte
        _strNomColonneFiltre = String.Empty

        'Jour type CAP
        _strFiltrePermanent = "CATEGORIE_JOUR_TYPE = 1"

        'Aucune limitation de sélection
        _strFiltre = String.Empty

        'Pas de bouton déplacer
        _blnAfficheBoutonOrdre = False

        _strJourSelection = String.Empty

        ' Built once per form and reused for every row lookup instead of creating a new object
        ' each time.
        _ClaJourType = New claAppGestionJourOld(_oBag, _oPlanning)

        Affiche_Bouton_Recherche_Taches = False

    End Sub
#End Region

#Region "Accesseurs de classe"

#Region "Lecture Ecriture"
    ''' <summary>
    ''' Setting the code immediately selects the first grid row whose code column matches it. A
    ''' blank code, or a code with no matching row, leaves the selection as it is.
    ''' </summary>
    Public Property Code_Jour_Selectionner() As String
        Get
            Return _strJourSelection
        End Get
        Set(ByVal Value As String)
            _strJourSelection = Value
            Selection_Jour()
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the toolbar button directly, so it only works after Formulaire_Initialiser
    ''' has created that button.
    ''' </summary>
    Public Property Cas_Emploi_Visible() As Boolean
        Get
            Return _tsEmploi.Visible
        End Get
        Set(ByVal value As Boolean)
            _tsEmploi.Visible = value
        End Set
    End Property
#End Region

#Region "Lecture"
    ''' <summary>
    ''' Lets the caller know, after closing this list, that the planning must be reloaded because a
    ''' day in use was changed.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property
#End Region

#End Region

#Region "Methodes de formulaire"
    ''' <summary>
    ''' The usage button is created and inserted at the front of the list toolbar before the base
    ''' initialisation runs, and Right alignment places it on the far side. A base failure is passed
    ''' on as False.
    ''' </summary>
    Public Overrides Function Formulaire_Initialiser() As Boolean
        ' Pas de bouton de Colonnes
        Affiche_Bouton_Colonnes = False
        ' Pas de bouton de Couleur
        Affiche_Bouton_Couleur = False

        _tsEmploi = New ToolStripButton
        _tsEmploi.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1526", "Cas d'emploi")
        _tsEmploi.Alignment = ToolStripItemAlignment.Right
        _tsEmploi.Image = My.Resources.Images.zoom
        ts_bar_Liste.Items.Insert(0, _tsEmploi)

        If Not MyBase.Formulaire_Initialiser() Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' After the base load, each row is checked for each range from 1 to 5. When
    ''' FLAG_PLAGE_n_ACTIVE is null or False, PLAGE_n_DEBUT and PLAGE_n_FIN are set to DBNull so the
    ''' grid shows empty cells. For example, a row with FLAG_PLAGE_3_ACTIVE = False and
    ''' PLAGE_3_DEBUT = 08:00 ends with both range 3 times empty. The same loop is repeated after
    ''' create, edit and delete.
    ''' </summary>
    Public Overrides Function Formulaire_Charger_Grille(Optional ByVal p_blnRefresh As Boolean = True) As Boolean
        Dim lint_Index As Integer
        Dim lint_Plage As Integer
        If MyBase.Formulaire_Charger_Grille(p_blnRefresh) Then
            Me.SuspendLayout()
            Me.gri_Liste.SuspendLayout()
            For lint_Index = 0 To _dv_Liste.Count - 1
                For lint_Plage = 1 To 5
                    If IsDBNull(_dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE")) OrElse Not _dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE") Then
                        _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_DEBUT") = DBNull.Value
                        _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_FIN") = DBNull.Value
                    End If
                Next
            Next
            Me.gri_Liste.ResumeLayout()
            Me.ResumeLayout()
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' In Selection mode, creation, duplication and deletion are disabled. Clearing
    ''' _blnAfficheBoutonSupprimer stops Grille_Selection_Change from turning delete back on. The
    ''' whole toolbar is hidden only when _blnModeSelection is also set.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        If Not MyBase.Formulaire_Configurer(p_Mode) Then
            Return False
        End If

        Select Case p_Mode
            Case eModeSaisie.Selection
                If _blnModeSelection Then
                    ts_bar_Liste.Visible = False
                End If
                ts_btn_Liste_Dupliquer.Enabled = False
                ts_btn_Liste_Nouveau.Enabled = False
                ts_btn_Liste_Supprimer.Enabled = False
                ts_pop_Liste_Dupliquer.Enabled = False
                ts_pop_Liste_Nouveau.Enabled = False
                ts_pop_Liste_Supprimer.Enabled = False
                _blnAfficheBoutonSupprimer = False
            Case Else

        End Select

        ' Called here so the delete buttons match the current row as soon as the mode is applied.
        Grille_Selection_Change()
        Me.grf_Liste.BtnVisible = False

        Return True
    End Function

    ''' <summary>
    ''' Sets the grid layout. The hidden code column goes at index 0 and the label at 1, followed by
    ''' a start/end pair for each of the five ranges shown as hh:mm. The category column and the
    ''' five activity flag columns are hidden.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean
        Dim lcolColonne As Colonne
        Dim lint_Cpt As Integer
        Dim lint_Plage As Integer

        If MyBase.Formulaire_Generer_ListeChamp() Then

            lcolColonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE_OLD.COD_JOUR_TYPEColumn.ColumnName)
            lcolColonne.blnVisible = False
            lcolColonne.blnModifiable = False
            lcolColonne.typType = GetType(System.String)
            lcolColonne.blnValeurVisible = False
            ' Column 0 holds the code; the other methods read gri_Liste(row, 0) as the day code,
            ' so this index and the column order must stay in step.
            _IdxColonneCode = 0

            _tabListeColonnes.Set_Ordre_Colonne(lcolColonne, 0)

            'Définition de la colonne titre
            lcolColonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE_OLD.LIB_JOUR_TYPEColumn.ColumnName)
            lcolColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0931", "Libellé")

            lcolColonne.typType = GetType(String)
            lcolColonne.blnVisible = True
            lcolColonne.blnModifiable = False
            lcolColonne.intWidth = 200
            lcolColonne.blnFiltreVisible = False
            lcolColonne.blnAutoSize = True
            _tabListeColonnes.Set_Ordre_Colonne(lcolColonne, 1)

            ' Range columns start after code and label. Range n takes positions 2n and 2n+1, so
            ' range 1 uses 2 and 3 and range 5 uses 10 and 11.
            lint_Cpt = 2


            For lint_Plage = 1 To 5

                lcolColonne = _tabListeColonnes.Find(CType(_oPlanning.dsCalendrier.JOUR_TYPE_OLD, DataTable).Columns("PLAGE_" & lint_Plage & "_DEBUT").ColumnName)
                lcolColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0242", "de")
                lcolColonne.intWidth = 50
                lcolColonne.blnVisible = True
                lcolColonne.blnModifiable = False
                lcolColonne.blnFiltreVisible = False
                lcolColonne.typType = GetType(System.TimeSpan)
                lcolColonne.StringFormat = "{0:hh':'mm}"
                ' Combined with the hh:mm format, this sets how a zero time is displayed in the
                ' range cells.
                lcolColonne.ZeroValue = eTextBoxZero.valeur_min_time
                lcolColonne.blnAutoSize = False
                _tabListeColonnes.Set_Ordre_Colonne(lcolColonne, lint_Cpt)

                lcolColonne = _tabListeColonnes.Find(CType(_oPlanning.dsCalendrier.JOUR_TYPE_OLD, DataTable).Columns("PLAGE_" & lint_Plage & "_FIN").ColumnName)
                lcolColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0243", "à")
                lcolColonne.intWidth = 50
                lcolColonne.blnVisible = True
                lcolColonne.blnModifiable = False
                lcolColonne.blnFiltreVisible = False
                lcolColonne.typType = GetType(System.TimeSpan)
                lcolColonne.StringFormat = "{0:hh':'mm}"
                lcolColonne.ZeroValue = eTextBoxZero.valeur_min_time
                lcolColonne.blnAutoSize = False

                _tabListeColonnes.Set_Ordre_Colonne(lcolColonne, lint_Cpt + 1)

                lint_Cpt = lint_Cpt + 2

            Next

            ' The permanent filter makes the category the same on every row, so its column is
            ' hidden.
            lcolColonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.CATEGORIE_JOUR_TYPEColumn.ColumnName)
            lcolColonne.blnVisible = False


            For lint_Plage = 1 To 5
                lcolColonne = _tabListeColonnes.Find(CType(_oPlanning.dsCalendrier.JOUR_TYPE_OLD, DataTable).Columns("FLAG_PLAGE_" & lint_Plage & "_ACTIVE").ColumnName)
                lcolColonne.blnVisible = False
            Next

            Return True
        Else
            Return False
        End If
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        'Bouton emploi
        _tsEmploi.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1526", "Cas d'emploi")

        'Le formulaire
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1527", "Liste des jours types")

    End Sub

    ''' <summary>
    ''' Runs for every formatted cell but only acts on the label column of a row with a code. It
    ''' loads the day and paints the label blue when the day cannot be deleted, black when it can.
    ''' If loading fails, the default colour is kept, and the object is unloaded in either case.
    ''' </summary>
    Protected Overrides Sub Grille_FormatterCellules(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        MyBase.Grille_FormatterCellules(sender, e)

        Dim loclaAfficheJournee As New claAppGestionJourOld(_oBag, _oPlanning)
        loclaAfficheJournee.Lecture_Seule = True

        'Formatage du nom du jour 
        If e.Column = 1 AndAlso gri_Liste(e.Row, 0).ToString.Trim.Length > 0 Then
            If _ClaJourType.Charger(gri_Liste(e.Row, 0)) Then
                'Chargement OK
                If Not _ClaJourType.Enregistrement.FLAG_SUPPRIMABLE Then
                    e.ForeBrush = Brushes.Blue
                Else
                    e.ForeBrush = Brushes.Black
                End If
            End If
            _ClaJourType.Decharger()
        End If

    End Sub
    ''' <summary>
    ''' On a row with a code, the delete button and menu entry are enabled only when the record
    ''' loaded, is deletable and _blnAfficheBoutonSupprimer is set. If Charger fails, their state is
    ''' left unchanged.
    ''' </summary>
    Protected Overrides Sub Grille_Selection_Change()
        MyBase.Grille_Selection_Change()

        Dim loclaAfficheJournee As New claAppGestionJourOld(_oBag, _oPlanning)
        loclaAfficheJournee.Lecture_Seule = True

        If gri_Liste(gri_Liste.CurrentRowIndex, 0).ToString.Trim.Length > 0 Then
            If _ClaJourType.Charger(gri_Liste(gri_Liste.CurrentRowIndex, 0)) Then
                'Chargement OK
                If ((Not _ClaJourType.Enregistrement Is Nothing) AndAlso _ClaJourType.Enregistrement.FLAG_SUPPRIMABLE) And _blnAfficheBoutonSupprimer Then
                    ' The expression True And Not x reduces to Not x, so delete stays disabled
                    ' while the form is in Selection mode.
                    ts_btn_Liste_Supprimer.Enabled = True And Not Me._ModeSaisie = eModeSaisie.Selection
                    ts_pop_Liste_Supprimer.Enabled = True And Not Me._ModeSaisie = eModeSaisie.Selection
                Else
                    ts_pop_Liste_Supprimer.Enabled = False
                    ts_btn_Liste_Supprimer.Enabled = False
                End If

            End If
            _ClaJourType.Decharger()
            ' Until the form has finished loading, a code set earlier through
            ' Code_Jour_Selectionner is not overwritten by the initial row selection.
            If _blnFormulaireCharger Then
                _strJourSelection = gri_Liste(gri_Liste.CurrentRowIndex, 0).ToString
            End If
        End If

    End Sub

    ''' <summary>
    ''' In selection mode with _blnModeSelection, the chosen code is returned to the caller.
    ''' Otherwise the detail form opens in Duplication, Modification or Selection mode. After an OK
    ''' result, inactive ranges are blanked again and the grid is refreshed.
    ''' </summary>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        Dim lfrm_Detail As frmDetailJourType
        Dim lint_Index As Integer
        Dim lint_Plage As Integer
        If _ModeSaisie = eModeSaisie.Selection And _blnModeSelection Then

            ' The caller reads this code through Code_Jour_Selectionner once the dialog returns
            ' OK.
            _strJourSelection = p_Code
            Me.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Else

            lfrm_Detail = New frmDetailJourType(_oBag, _oPlanning, Nothing)
            If p_Dupliquer Then
                lfrm_Detail.Formulaire_Configurer(eModeSaisie.Duplication, p_Code)
            Else
                ' Selection mode without _blnModeSelection reaches this branch and opens the
                ' detail form in Selection mode.
                If _ModeSaisie <> eModeSaisie.Selection Then
                    lfrm_Detail.Formulaire_Configurer(eModeSaisie.Modification, p_Code)
                Else
                    lfrm_Detail.Formulaire_Configurer(eModeSaisie.Selection, p_Code)
                End If
            End If

            lfrm_Detail.Categorie = eJourType.CAP

            If lfrm_Detail.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                For lint_Index = 0 To _dv_Liste.Count - 1
                    For lint_Plage = 1 To 5
                        If IsDBNull(_dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE")) OrElse Not _dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE") Then
                            _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_DEBUT") = DBNull.Value
                            _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_FIN") = DBNull.Value
                        End If
                    Next
                Next

                gri_Liste.Refresh()
                ' The planning is marked for refresh only when the detail form saved changes and
                ' its business object lists at least one week using this day.
                If lfrm_Detail.Donnees_Modifiees AndAlso lfrm_Detail.ClasseGestion.getListeSemaineEmploi.Length > 0 Then
                    _blnActualisePlanning = True
                End If
            End If

            lfrm_Detail.Dispose()
            lfrm_Detail = Nothing
        End If
    End Sub

    ''' <summary>
    ''' New days are always created in category CAP, which is set before configuration so
    ''' Formulaire_Configurer already knows the category.
    ''' </summary>
    Protected Overrides Sub Action_Nouveau()
        Dim lfrm_Detail As frmDetailJourType
        Dim lint_Index As Integer
        Dim lint_Plage As Integer

        lfrm_Detail = New frmDetailJourType(_oBag, _oPlanning, Nothing)
        lfrm_Detail.Categorie = eJourType.CAP
        ' A day that cannot be created closes the detail form, which is then not shown.
        If Not lfrm_Detail.Formulaire_Configurer(eModeSaisie.Creation, "") Then
            lfrm_Detail.Dispose()
            Exit Sub
        End If
        If lfrm_Detail.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            For lint_Index = 0 To _dv_Liste.Count - 1
                For lint_Plage = 1 To 5
                    If IsDBNull(_dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE")) OrElse Not _dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE") Then
                        _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_DEBUT") = DBNull.Value
                        _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_FIN") = DBNull.Value
                    End If
                Next
            Next

            gri_Liste.Refresh()
        End If

        lfrm_Detail.Dispose()
        lfrm_Detail = Nothing
    End Sub

    ''' <summary>
    ''' The day is loaded and validated with -1 before Supprimer is called. On success, the list is
    ''' reloaded and inactive range times are blanked again on the reloaded rows. If loading or
    ''' deletion fails, the grid is left as it was.
    ''' </summary>
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        Dim lint_Index As Integer
        Dim lint_Plage As Integer
        If _ClaJourType.Charger(p_Code) Then

            _ClaJourType.Valider(-1)

            If _ClaJourType.Supprimer Then
                Me.Formulaire_Raffraichir_Liste(Nothing)

                For lint_Index = 0 To _dv_Liste.Count - 1
                    For lint_Plage = 1 To 5
                        If IsDBNull(_dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE")) OrElse Not _dv_Liste(lint_Index)("FLAG_PLAGE_" & CType(lint_Plage, String) & "_ACTIVE") Then
                            _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_DEBUT") = DBNull.Value
                            _dv_Liste(lint_Index)("PLAGE_" & CType(lint_Plage, String) & "_FIN") = DBNull.Value
                        End If
                    Next
                Next

                gri_Liste.Refresh()
            End If

        End If

    End Sub
#End Region

#Region "Evènements bouton"
    ''' <summary>
    ''' Opens the usage form for the current row's code in the current input mode. It is shown only
    ''' when a row is current and its code is not blank, and it is disposed in every case.
    ''' </summary>
    Private Sub _tsEmploi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tsEmploi.Click
        Dim lfrm_EmploiJourType As frmCasEmploiCalendrier

        lfrm_EmploiJourType = New frmCasEmploiCalendrier(_oBag, _oPlanning)

        If gri_Liste.CurrentRowIndex >= 0 AndAlso gri_Liste(gri_Liste.CurrentRowIndex, 0).ToString.Trim.Length > 0 Then
            lfrm_EmploiJourType.Formulaire_Configurer(_ModeSaisie, eTypeEmploi.Jour_Type, gri_Liste(gri_Liste.CurrentRowIndex, 0).ToString)
            lfrm_EmploiJourType.ShowDialog()
        End If

        lfrm_EmploiJourType.Dispose()
    End Sub
#End Region

#Region "Méthodes privées"
    ''' <summary>
    ''' A linear search over the grid rows that compares column 0 with the stored code and selects
    ''' the first match. A blank code skips the search.
    ''' </summary>
    Private Sub Selection_Jour()
        Dim lint_Index As Integer
        If _strJourSelection.Trim.Length > 0 Then
            For lint_Index = 0 To _dv_Liste.Count - 1
                If gri_Liste(lint_Index, 0) = _strJourSelection Then
                    gri_Liste.Select(lint_Index)
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Evènements de la classe métier"

    ''' <summary>
    ''' Shows the business object's message request as a modal box owned by this form. The button
    ''' clicked is written to the ByRef p_Args.Retour so the business object can act on the answer.
    ''' </summary>
    Private Sub _ClaJourType_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _ClaJourType.Message
        Dim lresResult As DialogResult
        lresResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        p_Args.Retour = lresResult
    End Sub

    ''' <summary>
    ''' Same relay as the full message handler, but without the default button or options.
    ''' </summary>
    Private Sub _ClaJourType_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _ClaJourType.Message_Court
        Dim lresResult As DialogResult
        lresResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
        p_Args.Retour = lresResult
    End Sub

#End Region

End Class
