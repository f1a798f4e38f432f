' Lists the calendar's category-1 day types in the grid provided by frmAdvListeRoot. The
' constructor configures that base through its protected fields, and the initialise, configure,
' column-generation and grid hooks are overridden. Each row's code sits in grid column 0. The
' formatting and selection hooks use that code to load a read-only claAppGestionJour, which
' decides both the label colour and whether the Delete buttons are enabled. Creation, modification
' and duplication go to the frmDetailJourTypeV2 dialog, while colour changes and deletion go
' through the shared _ClaJourType, whose Message events are answered here with message boxes. In
' selection mode the picked code is kept in _strJourSelection for the caller, and
' Actualise_Planning reports whether an accepted edit touched a day type with a non-empty
' getListeSemaineEmploi list.
Imports System.Windows.Forms
Imports DirectPlanning.WinLayer.frmAdvListeRoot

Public Class frmListeJoursTypeV2
    Inherits frmAdvListeRoot

    ''' <summary>
    ''' Toolbar button that opens the usage view; it is created in Formulaire_Initialiser, so
    ''' Formulaire_Localiser and Cas_Emploi_Visible, which both dereference it, must not run before
    ''' that.
    ''' </summary>
    Private WithEvents _tsEmploi As ToolStripItem
    ''' <summary>
    ''' Code of the selected day type: set by the caller through Code_Jour_Selectionner, updated on
    ''' row changes once the form is loaded, and written when a row is picked in selection mode.
    ''' </summary>
    Private _strJourSelection As String
    ''' <summary>
    ''' Shared manager for colour changes and deletion; declared WithEvents so its Message and
    ''' Message_Court requests reach the handlers at the end of the class.
    ''' </summary>
    Private WithEvents _ClaJourType As claAppGestionJour
    ''' <summary>
    ''' Raised by Action_Modifier after an accepted edit and never reset in this class, so once True
    ''' it stays True for the life of the form.
    ''' </summary>
    Private _blnActualisePlanning As Boolean

#Region "Méthodes"
    ''' <summary>
    ''' Fills the protected settings that frmAdvListeRoot reads to build the list: table JOUR_TYPE
    ''' of dsCalendrier, sorted by ORDRE, with a permanent filter on category 1 and no user filter.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ' Cette procédure tient compte des paramètres suivants. 
        ' Pour plus d'informations voir la procédure Initialisation des paramètres protected de 
        ' frmAdvListeRoot().
        _blnGestionInactif = False
        ' Stays -1 until Formulaire_Generer_ListeChamp places the colour column and sets it to 1.
        _ColumnIdx_Couleur = -1
        _dsSource = _oPlanning.dsCalendrier
        _strMapping = "JOUR_TYPE"
        _strTri = "ORDRE"
        _strNomColonneFiltre = String.Empty
        ' Same filter as the True branch of Affiche_Ferie, which is why _blnAfficheFerie is set to
        ' True below directly rather than through the property.
        _strFiltrePermanent = "CATEGORIE_JOUR_TYPE = 1"
        _strFiltre = String.Empty
        _blnAfficheBoutonOrdre = True
        _strJourSelection = String.Empty

        ' Only this instance raises the handled Message events; the grid hooks use separate
        ' short-lived instances, so their loading and unloading leaves this one's state untouched.
        _ClaJourType = New claAppGestionJour(_oBag, _oPlanning)
        Affiche_Bouton_Recherche_Taches = False
        _blnAfficheFerie = True
    End Sub

    Public Overrides Function Formulaire_Initialiser() As Boolean

        Affiche_Bouton_Colonnes = False
        Affiche_Bouton_Couleur = True

        'Ajout du nouveau bouton
        Me._tsEmploi = New ToolStripButton
        ' The button is built and inserted at toolbar index 0 before the base initialisation runs,
        ' so it is already in place during that initialisation; if the base fails, the button
        ' stays in the toolbar.
        Me._tsEmploi.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1526", "Cas d'emploi")
        Me._tsEmploi.Alignment = ToolStripItemAlignment.Right
        Me._tsEmploi.Image = My.Resources.Images.zoom

        Me.ts_bar_Liste.Items.Insert(0, Me._tsEmploi)
        If Not MyBase.Formulaire_Initialiser Then Return False

        Return True
    End Function


    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        ' Base configuration runs first so the button states set below override whatever it chose.
        If Not MyBase.Formulaire_Configurer(p_Mode) Then Return False


        Select Case p_Mode

            Case eModeSaisie.Selection

                ' In selection mode the form only picks a code: with _blnModeSelection the whole
                ' toolbar is hidden, and in every case duplication, creation and deletion are
                ' disabled.
                If _blnModeSelection Then
                    Me.ts_bar_Liste.Visible = False
                End If
                Me.ts_btn_Liste_Dupliquer.Enabled = False
                Me.ts_btn_Liste_Nouveau.Enabled = False
                Me.ts_btn_Liste_Supprimer.Enabled = False

                Me.ts_pop_Liste_Dupliquer.Enabled = False
                Me.ts_pop_Liste_Nouveau.Enabled = False
                Me.ts_pop_Liste_Supprimer.Enabled = False

                ' Cleared so that Grille_Selection_Change, which requires this flag, cannot
                ' re-enable deletion on a later row change.
                _blnAfficheBoutonSupprimer = False

        End Select

        ' Re-evaluates the Delete buttons for the current row under the new mode.
        Grille_Selection_Change()
        grf_Liste.BtnVisible = False

        Return True

    End Function

    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean
        Dim Colonne As Colonne

        ' Positions set below are relied on elsewhere: code at 0 (read by every
        ' gri_Liste.Item(row, 0)), colour at 1, order at 2, and label at 3 (tested by
        ' Grille_FormatterCellules).
        If Not MyBase.Formulaire_Generer_ListeChamp() Then Return False

        'colonne code
        Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.COD_JOUR_TYPEColumn.ColumnName)
        Colonne.blnVisible = False
        Colonne.blnModifiable = False
        Colonne.typType = GetType(String)
        Colonne.blnValeurVisible = False
        _IdxColonneCode = 0
        _tabListeColonnes.Set_Ordre_Colonne(Colonne, 0)

        'colonne couleur
        Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.COULEURColumn.ColumnName)
        Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "")
        Colonne.blnVisible = True
        Colonne.blnModifiable = False
        Colonne.typType = GetType(Int32)
        Colonne.blnValeurVisible = False
        Colonne.blnFiltreVisible = False
        Colonne.intWidth = 50
        ' Tells the base which column holds the colour, replacing the -1 set in the constructor.
        _ColumnIdx_Couleur = 1
        _tabListeColonnes.Set_Ordre_Colonne(Colonne, 1)

        'colonne ordre
        Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.ORDREColumn.ColumnName)
        Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2845", "#")
        Colonne.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
        Colonne.typType = GetType(Int32)
        Colonne.blnVisible = True
        Colonne.blnModifiable = False
        Colonne.blnFiltreVisible = False
        Colonne.intWidth = 30
        _tabListeColonnes.Set_Ordre_Colonne(Colonne, 2)

        Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.LIB_JOUR_TYPEColumn.ColumnName)
        Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0931", "Libellé")
        Colonne.typType = GetType(String)
        Colonne.blnVisible = True
        Colonne.blnModifiable = False
        Colonne.intWidth = 200
        Colonne.blnFiltreVisible = True
        Colonne.blnAutoSize = True
        _tabListeColonnes.Set_Ordre_Colonne(Colonne, 3)

        ' The four shift columns, at positions 4 to 7, are shown read-only only when this registry
        ' setting is enabled; otherwise they stay hidden.
        If _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Emploi, eSousChapitreSysRegistre_General.General_Client, ecleSysRegistre_Calendrier.Cal_Jour_Type_Faction) Then

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_MATIN_ACTIVEColumn.ColumnName)
            Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#3118", "Matin")
            Colonne.intWidth = 50
            Colonne.blnVisible = True
            Colonne.blnModifiable = False
            Colonne.blnFiltreVisible = True
            Colonne.typType = GetType(Boolean)
            Colonne.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
            Colonne.blnAutoSize = False
            _tabListeColonnes.Set_Ordre_Colonne(Colonne, 4)

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_APRESMIDI_ACTIVEColumn.ColumnName)
            Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#3132", "Après midi")
            Colonne.intWidth = 60
            Colonne.blnVisible = True
            Colonne.blnModifiable = False
            Colonne.blnFiltreVisible = True
            Colonne.typType = GetType(Boolean)
            Colonne.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
            Colonne.blnAutoSize = False
            _tabListeColonnes.Set_Ordre_Colonne(Colonne, 5)

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_NUIT_ACTIVEColumn.ColumnName)
            Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#3120", "Nuit")
            Colonne.intWidth = 50
            Colonne.blnVisible = True
            Colonne.blnModifiable = False
            Colonne.blnFiltreVisible = True
            Colonne.typType = GetType(Boolean)
            Colonne.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
            Colonne.blnAutoSize = False
            _tabListeColonnes.Set_Ordre_Colonne(Colonne, 6)

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_JOUR_ACTIVEColumn.ColumnName)
            Colonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0649", "Jour")
            Colonne.intWidth = 50
            Colonne.blnVisible = True
            Colonne.blnModifiable = False
            Colonne.blnFiltreVisible = True
            Colonne.typType = GetType(Boolean)
            Colonne.ZeroValue = CalreVo.Controls.eTextBoxZero.ZeroEmpty
            Colonne.blnAutoSize = False
            _tabListeColonnes.Set_Ordre_Colonne(Colonne, 7)

        Else
            'colonne FACTION
            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_MATIN_ACTIVEColumn.ColumnName)
            Colonne.blnVisible = False

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_APRESMIDI_ACTIVEColumn.ColumnName)
            Colonne.blnVisible = False

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_NUIT_ACTIVEColumn.ColumnName)
            Colonne.blnVisible = False

            Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_JOUR_ACTIVEColumn.ColumnName)
            Colonne.blnVisible = False

        End If
        'colonne categorie
        Colonne = _tabListeColonnes.Find(_oPlanning.dsCalendrier.JOUR_TYPE.CATEGORIE_JOUR_TYPEColumn.ColumnName)
        Colonne.blnVisible = False

        Return True

    End Function

    Protected Overrides Sub Formulaire_Localiser()

        MyBase.Formulaire_Localiser()

        ' Text is reset together with the form title on each localisation, so _tsEmploi must
        ' already exist when this runs.
        Me._tsEmploi.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1526", "Cas d'emploi")
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1527", "Liste des jours types")

    End Sub

    Protected Overrides Sub Grille_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        Dim ClaJourType As claAppGestionJour

        ' Colours the label of each row blue when its day type is not deletable and black when it
        ' is; rows whose code is empty or fails to load keep the base formatting.
        MyBase.Grille_FormatterCellules(sender, e)

        ' A fresh read-only instance per call leaves _ClaJourType untouched; it is unloaded before
        ' and after the load.
        ClaJourType = New claAppGestionJour(_oBag, _oPlanning)
        ClaJourType.Lecture_Seule = True

        ' Column 3 is the label column placed by Formulaire_Generer_ListeChamp, and the code is
        ' read from column 0.
        If e.Column = 3 Then
            If gri_Liste.Item(e.Row, 0).ToString.Trim.Length > 0 Then

                ClaJourType.Decharger()
                If ClaJourType.Charger(gri_Liste.Item(e.Row, 0)) Then
                    If Not ClaJourType.Enregistrement.FLAG_SUPPRIMABLE Then
                        e.ForeBrush = System.Drawing.Brushes.Blue
                    Else
                        e.ForeBrush = System.Drawing.Brushes.Black
                    End If
                End If
                ClaJourType.Decharger()
            End If
        End If
    End Sub

    '-------------------------------------------------------------------------------
    ' Procédure    : Grille_Selection_Change
    '-------------------------------------------------------------------------------
    ' Historique   : 24-19-2009 Création
    '-------------------------------------------------------------------------------
    Protected Overrides Sub Grille_Selection_Change()
        Dim ClaJourType As claAppGestionJour

        ' Deletion is enabled for the current row only if its day type loads, is flagged
        ' deletable, _blnAfficheBoutonSupprimer is still True and the form is not in selection
        ' mode; if the load fails, the buttons keep their previous state.
        MyBase.Grille_Selection_Change()

        ClaJourType = New claAppGestionJour(_oBag, _oPlanning)
        ClaJourType.Lecture_Seule = True

        If gri_Liste.CurrentRowIndex >= 0 Then
            If gri_Liste.Item(gri_Liste.CurrentRowIndex, 0).ToString.Trim.Length > 0 Then
                'Affectation des boutons d'actions en fonction des droits du poste en cours
                If ClaJourType.Charger(gri_Liste.Item(gri_Liste.CurrentRowIndex, 0)) Then
                    ' The Nothing check short-circuits before FLAG_SUPPRIMABLE is read; the And
                    ' with _blnAfficheBoutonSupprimer is evaluated in either case.
                    If (ClaJourType.Enregistrement IsNot Nothing AndAlso _
                       ClaJourType.Enregistrement.FLAG_SUPPRIMABLE) And _
                       _blnAfficheBoutonSupprimer Then
                        ts_btn_Liste_Supprimer.Enabled = (_ModeSaisie <> eModeSaisie.Selection)
                        ts_pop_Liste_Supprimer.Enabled = (_ModeSaisie <> eModeSaisie.Selection)

                    Else
                        ts_pop_Liste_Supprimer.Enabled = False
                        ts_btn_Liste_Supprimer.Enabled = False

                    End If
                End If
                ' Annuler and Decharger run whether or not the load succeeded, so the temporary
                ' instance holds nothing afterwards.
                ClaJourType.Annuler()
                ClaJourType.Decharger()

                ' Recorded only once the form is loaded, so selection changes during loading do
                ' not overwrite a code given beforehand through Code_Jour_Selectionner.
                If _blnFormulaireCharger Then _strJourSelection = gri_Liste.Item(gri_Liste.CurrentRowIndex, 0).ToString
            End If
        End If

        gri_Liste.Refresh()

        ClaJourType = Nothing

    End Sub

    Protected Overrides Sub Action_Gestion_Couleur(eTypeActionCouleur As eTypeActionCouleur)
        ' Delegates to _ClaJourType; success marks the entry as saved through _SaisieEnregistree,
        ' while failure shows a stop-icon error and leaves that flag unchanged.
        If Not _ClaJourType.Action_Gestion_Couleur(eTypeActionCouleur) Then

            Dim strMsg As String
            Dim strTitre As String

            'Affiche d'un message d'erreur
            strMsg = _oBag.Local.GetText(My.Resources.ID_RES, "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2254", "Problème interne")

            MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Else
            _SaisieEnregistree = True
        End If
    End Sub
    '-------------------------------------------------------------------------------
    ' Procédure    : Action_Modifier
    ' Description  : Modification d'un enregistement dans la liste
    '-------------------------------------------------------------------------------
    ' Historique   : 06-11-2009 Création
    '-------------------------------------------------------------------------------
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        Dim frmJourType As frmDetailJourTypeV2

        'si mode selection
        If _ModeSaisie = eModeSaisie.Selection And _blnModeSelection Then
            Me._strJourSelection = CStr(p_Code)
            Me.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK

            'si pas mode selection
        Else

            ' Otherwise the detail dialog opens in Duplication when requested, else in
            ' Modification, or in Selection mode when the list is in selection mode without
            ' _blnModeSelection.
            frmJourType = New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
            If p_Dupliquer Then
                frmJourType.Formulaire_Configurer(eModeSaisie.Duplication, p_Code)
            Else
                If _ModeSaisie <> eModeSaisie.Selection Then
                    frmJourType.Formulaire_Configurer(eModeSaisie.Modification, p_Code)
                Else
                    frmJourType.Formulaire_Configurer(eModeSaisie.Selection, p_Code)
                End If
            End If

            frmJourType.Categorie = eJourType.Chantier
            If frmJourType.ShowDialog(Me) = Windows.Forms.DialogResult.OK _
            Then
                gri_Liste.Refresh()
                ' The planning flag is raised only when the dialog was accepted, it reports
                ' modified data and its manager's getListeSemaineEmploi list is not empty; for
                ' example, an accepted edit with an empty list leaves Actualise_Planning False.
                If frmJourType.Donnees_Modifiees AndAlso frmJourType.ClasseGestion.getListeSemaineEmploi.Length > 0 Then
                    _blnActualisePlanning = True
                End If
            End If

            ' The detail form's manager is unloaded and the form disposed whatever the dialog
            ' result.
            frmJourType.ClasseGestion.Decharger()
            frmJourType.Dispose()
            frmJourType = Nothing
        End If

    End Sub

    '-------------------------------------------------------------------------------
    ' Procédure    : Action_Nouveau
    ' Description  : Création d'un nouvel enregistrement
    '-------------------------------------------------------------------------------
    ' Historique   : 06-11-2009 Création
    '-------------------------------------------------------------------------------
    Protected Overrides Sub Action_Nouveau()
        Dim frmJourType As frmDetailJourTypeV2

        ' Opens the detail dialog in creation mode with an empty code; unlike Action_Modifier, it
        ' never sets _blnActualisePlanning.
        frmJourType = New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
        frmJourType.Categorie = eJourType.Chantier
        frmJourType.Formulaire_Configurer(eModeSaisie.Creation, "")
        If frmJourType.ShowDialog(Me) = Windows.Forms.DialogResult.OK _
        Then
            gri_Liste.Refresh()
        End If

        frmJourType.ClasseGestion.Decharger()
        frmJourType.Dispose()
        frmJourType = Nothing

    End Sub

    '-------------------------------------------------------------------------------
    ' Procédure    : Action_Supprimer
    ' Description  : Suppression d'un enregistement
    '-------------------------------------------------------------------------------
    ' Historique   : 06-11-2009 Création
    '-------------------------------------------------------------------------------
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)

        ' Works on the shared _ClaJourType, so any Message or Message_Court event raised while
        ' validating or deleting is shown by this form; if the code does not load, nothing
        ' happens.
        If _ClaJourType.Charger(p_Code) Then
            _ClaJourType.Valider(-1)
            ' On success the list is re-read and repainted; on failure pending changes are
            ' cancelled; the record is unloaded in both branches.
            If _ClaJourType.Supprimer Then
                Formulaire_Raffraichir_Liste(Nothing)
                gri_Liste.Refresh()
                _ClaJourType.Decharger()
            Else
                _ClaJourType.Annuler()
                _ClaJourType.Decharger()
            End If

        End If

    End Sub

    '-------------------------------------------------------------------------------
    ' Procédure    : _tsEmploi_Click
    ' Description  : Affiche les calques utilisant le jour type selectionner
    '-------------------------------------------------------------------------------
    ' Historique   : 08-10-2009 Création
    '-------------------------------------------------------------------------------
    Private Sub _tsEmploi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tsEmploi.Click

        Dim frm As frmCasEmploiCalendrier

        ' The usage form is created even when no row with a code is current; in that case it is
        ' disposed without being shown.
        frm = New frmCasEmploiCalendrier(_oBag, _oPlanning)
        If gri_Liste.CurrentRowIndex >= 0 AndAlso gri_Liste.Item(gri_Liste.CurrentRowIndex, 0).ToString.Trim.Length > 0 Then

            ' Passes the current mode, the Jour_Type usage kind and the code from column 0.
            frm.Formulaire_Configurer(_ModeSaisie, eTypeEmploi.Jour_Type, gri_Liste.Item(gri_Liste.CurrentRowIndex, 0).ToString)
            frm.ShowDialog()
        End If
        frm.Dispose()

    End Sub

    '-------------------------------------------------------------------------------
    ' Procédure    : Selection_Jour
    ' Description  : Selectionne le code de jour transmis dans la liste
    '-------------------------------------------------------------------------------
    ' Historique   : 04-02-2011 Création
    '-------------------------------------------------------------------------------
    Private Sub Selection_Jour()
        Dim intRowIndex As Integer

        ' Scans the rows of _dv_Liste in order and selects the first whose column 0 equals
        ' _strJourSelection; with an empty code or no match, the grid selection is left as it is.
        If _strJourSelection.Trim.Length > 0 Then
            For intRowIndex = 0 To _dv_Liste.Count - 1
                If gri_Liste.Item(intRowIndex, 0) = _strJourSelection Then
                    gri_Liste.Select(intRowIndex)
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Setting the code also moves the grid selection to its row through Selection_Jour; reading
    ''' returns the last recorded code, which in selection mode is the one the user picked.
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
    ''' Shows or hides the usage button; like Formulaire_Localiser, it needs _tsEmploi, which exists
    ''' only after Formulaire_Initialiser.
    ''' </summary>
    Public Property Cas_Emploi_Visible() As Boolean
        Get
            Return Me._tsEmploi.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me._tsEmploi.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by the caller after the form closes; True once Action_Modifier has accepted an edit
    ''' whose week list was non-empty.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property

    Private _blnAfficheFerie As Boolean
    ''' <summary>
    ''' Switches the permanent filter between category 1 alone and category 1 without the row coded
    ''' JT_FERIE; the setter only changes _strFiltrePermanent and does not refresh the list here.
    ''' </summary>
    Public Property Affiche_Ferie() As Boolean
        Get
            Return _blnAfficheFerie
        End Get
        Set(value As Boolean)
            _blnAfficheFerie = value
            If Not value Then
                _strFiltrePermanent = "COD_JOUR_TYPE <> 'JT_FERIE' and CATEGORIE_JOUR_TYPE = 1"
            Else
                _strFiltrePermanent = "CATEGORIE_JOUR_TYPE = 1"
            End If

        End Set
    End Property

#End Region

#Region "Gestion des messages"
    '-------------------------------------------------------------------------------
    ' Procédure    : _ClaJourType_Message
    '-------------------------------------------------------------------------------
    ' Historique   : 09-07-2010 Création
    '-------------------------------------------------------------------------------
    Private Sub _ClaJourType_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _ClaJourType.Message
        Dim Reponse As DialogResult

        ' Shows the manager's message in a box owned by this form and returns the clicked button
        ' through the ByRef p_Args.Retour, which is how _ClaJourType learns the answer.
        Reponse = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        p_Args.Retour = Reponse


    End Sub
    '-------------------------------------------------------------------------------
    ' Procédure    : _ClaJourType_Message_Court
    '-------------------------------------------------------------------------------
    ' Historique   : 11-06-2010 Création
    '-------------------------------------------------------------------------------
    Private Sub _ClaJourType_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _ClaJourType.Message_Court
        Dim Reponse As DialogResult

        ' Same handling for the short form of the event, without default button or options.
        Reponse = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
        p_Args.Retour = Reponse

    End Sub
#End Region

End Class
