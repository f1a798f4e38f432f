' Lists the activities (operations for a maintenance planning) held in the planning's activity
' dataset, with three filters: one resource chosen in the txt_Cod_Ressource picker, or one work
' unit given by the caller, or none. The constructor copies the work-unit and activity-resource
' tables into the activity dataset so relation columns and row links resolve, and every dialog
' that may change them repeats that copy and reloads the grid. Formulaire_Configurer turns the
' preset machine filter into a picker value, and Action_Recherche_Libelle_Ressource checks it and
' reloads through Formulaire_Charger_Grille, which picks the filter mode. _blnChargement stops the
' picker's code-change event from re-entering that lookup. Actualise_Planning tells the caller
' whether a detail dialog changed data.
Imports DirectPlanning.AppLayer
Imports System.Windows.Forms
Imports CalreVo.Controls
Imports CalreVo.Kernel
Public Class frmListeOperations
    Inherits frmAdvListeRoot

#Region "Variable Privée"

    ''' <summary>
    ''' Application-layer manager used for deletion and colour changes; declared WithEvents so its
    ''' Message and Message_Court requests are answered by message boxes owned by this form.
    ''' </summary>
    Private WithEvents _oGestionOperation As claAppGestionActivite

    ''' <summary>
    ''' Code of the resource whose linked activities are listed; Nothing or blank means no resource
    ''' filter. Set through Filtre_Machine before Formulaire_Configurer, then rewritten by
    ''' Action_Recherche_Libelle_Ressource from the picker.
    ''' </summary>
    Private _strFiltreMachine As String
    ''' <summary>
    ''' True while the form itself sets the picker code or runs the resource picker, so
    ''' txt_Cod_Ressource_Changement_Code does not start a second lookup and grid reload.
    ''' </summary>
    Private _blnChargement As Boolean
    ''' <summary>
    ''' Work-unit code passed to Formulaire_Configurer; it is applied only when no machine filter is
    ''' active.
    ''' </summary>
    Private _strCodeUniteOeuvre As String
    ''' <summary>
    ''' Becomes True as soon as an activity detail dialog reports modified data and is not reset in
    ''' this class.
    ''' </summary>
    Private _blnActualisePlanning As Boolean

#End Region
#Region "Constructeurs"

    ''' <summary>
    ''' Sets no planning, dataset or column mapping, so the list behaviour below depends on the
    ''' parameterised constructor.
    ''' </summary>
    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _strFiltreMachine = String.Empty
    End Sub

    ''' <summary>
    ''' Prepares the base list for the ACTIVITE table of the planning's activity dataset; the table
    ''' title depends on whether the planning is a maintenance planning.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)

        MyBase.New(p_oBag, p_oPlanning)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        _strMapping = "ACTIVITE"       'Mettre nom entite
        If _oPlanning.Type_Planning = eTypePlanning.Maintenance Then
            _strNomClairTable = _oBag.Local.GetText(My.Resources.ID_RES, "_#1406", "Opérations")
        Else
            _strNomClairTable = _oBag.Local.GetText(My.Resources.ID_RES, "_#2269", "Activités")
        End If

        ' Starts without a colour column; Formulaire_Generer_ListeChamp later sets it to 0 when it
        ' places COULEUR first.
        _ColumnIdx_Couleur = -1                                                 'La liste n'affiche pas de colonne couleur
        ' Formulaire_Generer_ListeChamp changes this to 2 after colour and order take positions 0
        ' and 1; Grille_Selection_Change and Action_Ref_Machines read the selected activity code
        ' at this index.
        _IdxColonneCode = 0
        _NomColonneCode = "COD_OPERATION"

        _dsSource = p_oPlanning.dsActivite

        ' Clear then Merge replaces the rows rather than adding to them, so rows removed from the
        ' source tables do not linger. The copies feed the UNITE_OEUVRE_ACTIVITE and
        ' ACTIVITE_ACTIVITE_RESSOURCE relation columns and GetACTIVITE_RESSOURCERows. The same
        ' pair of steps follows every dialog that can change these tables.
        _oPlanning.dsActivite.UNITE_OEUVRE.Clear()
        _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Copy)

        _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
        _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy)

        _blnAfficheBoutonOrdre = True                                            'Des boutons triés sont disponibles
        _blnGestionInactif = False                                              ' gestion des champs actifs/inactifs désactivée
        _strMappingInactif = ""
        _strFiltre = String.Empty
        _blnAfficheBoutonSupprimer = True
        Me.Affiche_Bouton_Colonnes = False

        ' Created once the base fields and planning are available; it serves deletion and colour
        ' changes for the whole life of the form.
        _oGestionOperation = New claAppGestionActivite(_oBag, _oPlanning)

        ' Formulaire_Configurer later replaces this with the explicit "Ordre ASC" sort.
        _strTri = "ORDRE"           ' Spécifique liste à niveau

        _blnActualisePlanning = False

        ' Runs last, after mapping, source, sort, filter and button flags are set.
        Formulaire_Initialiser()
    End Sub

#End Region
#Region "Propriétés publiques"

    ''' <summary>
    ''' Set before Formulaire_Configurer to open the list already filtered on one resource.
    ''' </summary>
    Public Property Filtre_Machine() As String
        Get
            Return _strFiltreMachine
        End Get
        Set(ByVal value As String)
            _strFiltreMachine = value
        End Set
    End Property

    ''' <summary>
    ''' Lets the caller know after closing whether a detail dialog modified activity data.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property

    ''' <summary>
    ''' Order matters. The machine filter is resolved into the picker, and the work-unit code is
    ''' stored before the lookup loads the grid. Only then does the base configuration run; a False
    ''' from it ends here. Users without the AdminDP role are switched to consultation, and the
    ''' picker is bound to the resource table afterwards.
    ''' </summary>
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_strCodeUniteOeuvre As String = "") As Boolean

        'Configuration ds mode liste
        Dim ogestRessource As New claAppGestionRessource(_oBag, _oPlanning)

        Me._strTri = "Ordre ASC"

        ' Nothing clears the picker directly; any other value, empty included, goes through a
        ' resource load and the picker is cleared when that load fails.
        If Me._strFiltreMachine IsNot Nothing Then
            If ogestRessource.Charger(Me._strFiltreMachine) = True Then
                txt_Cod_Ressource.SetCode(ogestRessource.Enregistrement.COD_RESSOURCE)
                txt_Cod_Ressource.SetLibelle(ogestRessource.Enregistrement.LIB_RESSOURCE)
            Else
                txt_Cod_Ressource.SetCode("")
                txt_Cod_Ressource.SetLibelle("")
            End If
        Else
            txt_Cod_Ressource.SetCode(String.Empty)
            txt_Cod_Ressource.SetLibelle(String.Empty)
        End If

        ' The picker's lookup button is only usable when a resource code is present.
        If txt_Cod_Ressource.GetCode.Trim.Length > 0 Then
            txt_Cod_Ressource.LbtnEnabled = True
        Else
            txt_Cod_Ressource.LbtnEnabled = False
        End If

        _strCodeUniteOeuvre = p_strCodeUniteOeuvre

        ' This may reject the resource (no work unit) and clear _strFiltreMachine, and it always
        ' reloads the grid with whichever filter remains.
        Action_Recherche_Libelle_Ressource()

        If MyBase.Formulaire_Configurer(p_Mode) = False Then
            Return False
        Else
            'Configuration du picker
            If Me._oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.AdminDP) = False Then
                Me.Mode_Consultation()
            End If

            txt_Cod_Ressource.Source = _oPlanning.dsRessource
            txt_Cod_Ressource.Table = "RESSOURCE"
            txt_Cod_Ressource.Nom_Colonne_Couleur = "COLOR"
            txt_Cod_Ressource.Colonne_Code = "COD_RESSOURCE"
            txt_Cod_Ressource.Colonne_Libelle = "LIB_RESSOURCE"
            txt_Cod_Ressource.SupprimmeFiltre(-1)
            txt_Cod_Ressource.SupprimmeOption(-1)
            If _oPlanning.Type_Planning = eTypePlanning.Maintenance Then
                txt_Cod_Ressource.TitrePicker = _oBag.Local.GetText(My.Resources.ID_RES, "_#2235", "Liste des machines")
            Else
                ' Outside maintenance the title takes the plural resource label stored in the
                ' system registry.
                txt_Cod_Ressource.TitrePicker = _oBag.Local.GetText(My.Resources.ID_RES, "_#2270", "Liste des ressources '%1'", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Libelle, eCleSysRegistre_Ressource.PluralRessourceLib))
            End If


            Return True
        End If

    End Function

    ''' <summary>
    ''' After the base builds the column list, the columns are laid out as: colour 0, order 1,
    ''' activity code 2, label 3, work unit 4, work-unit label 5, hidden resource code 6.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean

        If MyBase.Formulaire_Generer_ListeChamp = True Then

            Dim oCol As Colonne

            ' The colour column is shown 50 wide, read-only and without its value; its position 0
            ' matches _ColumnIdx_Couleur.
            oCol = Me._tabListeColonnes.Find(Me._oPlanning.dsActivite.ACTIVITE.COULEURColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "")
            oCol.blnVisible = True
            oCol.blnModifiable = False
            oCol.typType = GetType(Integer)
            oCol.blnValeurVisible = False
            oCol.intWidth = 50
            _ColumnIdx_Couleur = 0
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 0)

            ' Affiche_Zero makes an order of 0 show as a number instead of an empty cell.
            oCol = Me._tabListeColonnes.Find(Me._oPlanning.dsActivite.ACTIVITE.ORDREColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2845", "#")
            oCol.ZeroValue = eTextBoxZero.Affiche_Zero
            oCol.typType = GetType(Integer)
            oCol.blnVisible = True
            oCol.blnModifiable = False
            oCol.intWidth = 30
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 1)

            oCol = Me._tabListeColonnes.Find(Me._oPlanning.dsActivite.ACTIVITE.COD_ACTIVITEColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1743", "Code opération")
            oCol.intWidth = 90
            oCol.blnModifiable = False
            oCol.blnAutoSize = False
            ' Kept in step with the position given to the code column just below.
            _IdxColonneCode = 2
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 2)
            oCol.blnVisible = True


            oCol = Me._tabListeColonnes.Find(Me._oPlanning.dsActivite.ACTIVITE.LIB_ACTIVITEColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1744", "Libellé opération")
            oCol.intWidth = 150
            oCol.blnModifiable = False
            oCol.blnAutoSize = True
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 3)
            oCol.blnVisible = True

            oCol = Me._tabListeColonnes.Find(Me._oPlanning.dsActivite.ACTIVITE.COD_UNITE_OEUVREColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2271", "Unité d'oeuvre")
            oCol.intWidth = 90
            oCol.blnModifiable = False
            oCol.blnAutoSize = False
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 4)
            oCol.blnVisible = True

            ' SUP_VIDE is displayed through the UNITE_OEUVRE_ACTIVITE relation as the work-unit
            ' label, read from the UNITE_OEUVRE copy made in the constructor.
            oCol = Me._tabListeColonnes.Find(Me._oPlanning.dsActivite.ACTIVITE.SUP_VIDEColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2272", "Libellé unité d'oeuvre")
            oCol.intWidth = 150
            oCol.blnAutoSize = True
            oCol.blnColonneRelation = True
            oCol.blnVisible = True
            oCol.blnVisualisable = True
            oCol.datColonneRelation = Me._oPlanning.dsActivite.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn
            oCol.strNomRelation = "UNITE_OEUVRE_ACTIVITE"
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 5)

            ' Ajout col non visible pour filtrage sur ressource

            oCol = New Colonne
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0200", "Code Ressource")
            oCol.intWidth = 0
            oCol.blnAutoSize = False
            oCol.blnColonneRelation = True
            oCol.blnVisible = False
            oCol.blnVisualisable = False
            oCol.strNom = "COD_RESSOURCE"
            oCol.datColonneRelation = Me._oPlanning.dsActivite.ACTIVITE_RESSOURCE.COD_RESSOURCEColumn
            oCol.strNomRelation = "ACTIVITE_ACTIVITE_RESSOURCE"
            oCol.intOrdre = Me._tabListeColonnes.Count(False)
            Me._tabListeColonnes.Add(oCol)
            Me._tabListeColonnes.Set_Ordre_Colonne(oCol, 6)

        End If

        Return True
    End Function

    ''' <summary>
    ''' The base version is not called, so the single reference is "Machines compatibles", wired to
    ''' Action_Ref_Machines. Grille_Selection_Change finds the toolbar button and popup item by this
    ''' same localised text.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_Reference() As Boolean

        'Suppression des références inutiles (salarié)
        Formulaire_Ajoute_Reference(_oBag.Local.GetText(My.Resources.ID_RES, "_#2273", "Machines compatibles"), My.Resources.Images.Box_Violet16, AddressOf Me.Action_Ref_Machines)

        Return True
    End Function

    Protected Overrides Function Formulaire_Generer_Action() As Boolean
        Return MyBase.Formulaire_Generer_Action()
    End Function

    ''' <summary>
    ''' The window title and the picker label follow the planning type.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()

        MyBase.Formulaire_Localiser()
        ' Ajugts Param
        If _oPlanning.Type_Planning = eTypePlanning.Maintenance Then
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2274", "Liste des opérations")
            txt_Cod_Ressource.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2275", "Utilisant cette machine")
        Else
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2276", "Liste des activités")
            txt_Cod_Ressource.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2277", "Utilisant cette ressource")
        End If

    End Sub

    ''' <summary>
    ''' The machine filter has priority over the work-unit code. With a machine, the base loads
    ''' without refresh and Formulaire_Charger_Grille_Ressource then rebuilds the view with an IN
    ''' filter. With only a work unit, a permanent "COD_UNITE_OEUVRE = ..." filter is used.
    ''' Otherwise the permanent filter is cleared so an earlier one does not persist.
    ''' </summary>
    Public Overrides Function Formulaire_Charger_Grille(Optional ByVal p_blnRefresh As Boolean = True) As Boolean

        If Me._strFiltreMachine IsNot Nothing AndAlso _strFiltreMachine.Trim.Length > 0 Then

            _strNomColonneFiltre = "COD_RESSOURCE"
            _strFiltre = CalreVo.Kernel.SqlTools.PrepareString(_strFiltreMachine)

            MyBase.Formulaire_Charger_Grille(False)

            Return Me.Formulaire_Charger_Grille_Ressource()
        ElseIf _strCodeUniteOeuvre IsNot Nothing AndAlso _strCodeUniteOeuvre.Trim.Length > 0 Then
            _strFiltrePermanent = "COD_UNITE_OEUVRE = " & CalreVo.Kernel.SqlTools.PrepareString(_strCodeUniteOeuvre)
            Return MyBase.Formulaire_Charger_Grille(p_blnRefresh)
        Else
            _strFiltrePermanent = String.Empty
            Return MyBase.Formulaire_Charger_Grille(p_blnRefresh)
        End If

    End Function

    ''' <summary>
    ''' Scans the ACTIVITE rows and collects the prepared code of each activity that has an
    ''' ACTIVITE_RESSOURCE row for _strFiltreMachine. A new sorted view is filtered on that list and
    ''' bound to the grid. Example: activities A1 and A3 both linked to M1 give "COD_ACTIVITE  IN("
    ''' &amp; A3 &amp; "," &amp; A1 &amp; ")", with A3 first because the scan runs from the last
    ''' row.
    ''' </summary>
    Public Overridable Function Formulaire_Charger_Grille_Ressource() As Boolean

        Dim oLig As dsActivite0.ACTIVITERow
        Dim i As Integer
        Dim blnOkRessource As Boolean
        Dim strCodeActivite As String = String.Empty


        ' The grid is unbound before the view it shows is replaced.
        Me.gri_Liste.DataSource = Nothing

        _dv_Liste = New DataView
        _dv_Liste.Table = _dsSource.Tables(_strMapping)
        _dv_Liste.Sort = Me._strTri

        For i = _dsSource.Tables(_strMapping).Rows.Count - 1 To 0 Step -1

            oLig = _dsSource.Tables(_strMapping).Rows(i)

            blnOkRessource = False

            ' Deleted rows are skipped because reading their fields or child rows throws in
            ' ADO.NET.
            If Not oLig Is Nothing AndAlso oLig.RowState <> DataRowState.Deleted Then

                Dim orLig As dsActivite0.ACTIVITE_RESSOURCERow
                For Each orLig In oLig.GetACTIVITE_RESSOURCERows()
                    If orLig.COD_RESSOURCE = Me._strFiltreMachine Then
                        If strCodeActivite.Trim.Length = 0 Then
                            strCodeActivite = CalreVo.Kernel.SqlTools.PrepareString(oLig.COD_ACTIVITE)
                        Else
                            strCodeActivite &= "," & CalreVo.Kernel.SqlTools.PrepareString(oLig.COD_ACTIVITE)
                        End If
                        blnOkRessource = True

                    End If
                Next orLig

            End If

        Next

        ' With no matching activity the filter compares against the literal code '-1' instead of
        ' building an IN list with no items.
        If strCodeActivite.Trim.Length = 0 Then
            _dv_Liste.RowFilter = "COD_ACTIVITE = '-1'"
            ' The same expression is stored as the permanent filter, the field the other branches
            ' of Formulaire_Charger_Grille also set.
            _strFiltrePermanent = "COD_ACTIVITE = '-1'"
        Else
            _dv_Liste.RowFilter = "COD_ACTIVITE  IN(" & strCodeActivite & ")"
            _strFiltrePermanent = "COD_ACTIVITE  IN(" & strCodeActivite & ")"
        End If

        gri_Liste.DataSource = _dv_Liste
        gri_Liste.DataMember = ""
        grf_Liste.DataGrid = gri_Liste

        ' With no rows, the selection handler is called directly so the selection-dependent
        ' buttons are still updated.
        If _dv_Liste.Count > 0 Then
            gri_Liste.Select(0)
        Else
            Grille_Selection_Change()
        End If

        Me.Formulaire_Raffraichir_Barre_Status()

        Return True
    End Function

#End Region
#Region "Redefinition of data list events handlers"

    ''' <summary>
    ''' The "Machines compatibles" toolbar button and popup item are enabled only when the selected
    ''' activity loads and has a non-empty work unit. The button is found by its localised text, and
    ''' the popup item by the key "ts_pop_ref_" followed by that text.
    ''' </summary>
    Protected Overrides Sub Grille_Selection_Change()
        MyBase.Grille_Selection_Change()
        Dim B As ToolStripButton
        Dim blnExist As Boolean = False
        B = Nothing
        ' Bouton Machines Compatibles
        Dim strCodeSelect As String
        ' A separate manager is used so that _oGestionOperation keeps whatever record it has
        ' loaded; it is unloaded at the end of this branch.
        Dim ogestAct As New claAppGestionActivite(_oBag, _oPlanning)
        If Me.Ligne_Courante >= 0 Then
            strCodeSelect = CStr(Me.gri_Liste.Item(Ligne_Courante, _IdxColonneCode))
            For Each B In Me.ts_bar_Liste.Items
                If B.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2273", "Machines compatibles") Then
                    blnExist = True
                    Exit For
                End If
            Next
            Dim mboxMenu As ToolStripMenuItem = Me.ts_popr_Liste.Items("ts_pop_ref_" & _oBag.Local.GetText(My.Resources.ID_RES, "_#2273", "Machines compatibles"))

            If blnExist = True AndAlso B IsNot Nothing Then
                If ogestAct.Charger(strCodeSelect) = True AndAlso ogestAct.Enregistrement.COD_UNITE_OEUVRE.Trim.Length > 0 Then
                    B.Enabled = True
                    If Not mboxMenu Is Nothing Then
                        mboxMenu.Enabled = True
                    End If

                Else
                    B.Enabled = False
                    If Not mboxMenu Is Nothing Then
                        mboxMenu.Enabled = False
                    End If
                End If
            End If
            ogestAct.Decharger()
            ogestAct = Nothing
        Else
            For Each B In Me.ts_bar_Liste.Items
                If B.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2273", "Machines compatibles") Then
                    blnExist = True
                    Exit For
                End If
            Next
            If blnExist = True Then
                B.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the detail form in consultation mode when the list is read-only, otherwise in
    ''' duplicate or simple-modification mode. On OK the entry is marked saved. Only a duplication
    ''' refreshes the copied tables and reloads the grid.
    ''' </summary>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        ' Si detail operation proposer
        'le choix entre dupliquer ou pas
        Dim oFrm As New frmDetailOperation(_oBag, _oPlanning, Nothing, New claPaletteDP)
        Dim ogestRes As New claAppGestionRessource(_oBag, _oPlanning)

        If _blnModeConsultation = True Then
            oFrm.Formulaire_Configurer(eModeSaisie.Consultation, p_Code)
        Else
            If p_Dupliquer = True Then
                oFrm.Formulaire_Configurer(eModeSaisie.Dupliquer, p_Code)
            Else
                oFrm.Formulaire_Configurer(eModeSaisie.Modif_Simple, p_Code)
            End If

        End If

        If oFrm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            _SaisieEnregistree = True
            If p_Dupliquer = True Then
                'Recharge le dataset local avec le dataset de l'entité.car il y a eu modif de la ressource
                _oPlanning.dsActivite.UNITE_OEUVRE.Clear()
                _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Copy)

                _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
                _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy)

                Me.Formulaire_Charger_Grille()
            End If

        End If
        ' Checked whatever the dialog returned, so changes saved before a cancel still set
        ' Actualise_Planning.
        If oFrm.Donnees_Modifiees = True Then
            Me._blnActualisePlanning = True
        End If
        oFrm.Dispose()
        oFrm = Nothing


    End Sub

    ''' <summary>
    ''' Validate first commits any code typed in the picker. When that resource loads, the new
    ''' activity form is pre-filled with the resource and its work unit.
    ''' </summary>
    Protected Overrides Sub Action_Nouveau()
        Dim oFrm As New frmDetailOperation(_oBag, _oPlanning, Nothing, New claPaletteDP)
        Dim ogestRes As New claAppGestionRessource(_oBag, _oPlanning)

        txt_Cod_Ressource.Validate()
        If txt_Cod_Ressource.GetCode.Trim.Length > 0 Then
            If ogestRes.Charger(txt_Cod_Ressource.GetCode) = True Then
                oFrm.Unite_Oeuvre = ogestRes.Enregistrement.COD_UNITE_OEUVRE
                oFrm.Ressource = ogestRes
            End If
        End If

        oFrm.Formulaire_Configurer(eModeSaisie.Creation, "")
        If oFrm.ShowDialog(Me) = DialogResult.OK Then
            _SaisieEnregistree = True
            Me.Grille_Selection_Change()
        End If
        ' Only when a resource was loaded above are the copied tables refreshed and the grid
        ' reloaded, whether the dialog was confirmed or not.
        If ogestRes.EstCharger = True Then
            'Recharge le dataset local avec le dataset de l'entité.car il y a eu modif de la ressource
            _oPlanning.dsActivite.UNITE_OEUVRE.Clear()
            _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Copy)

            _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
            _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy)

            'Ressource merge
            Me.Formulaire_Charger_Grille()
        End If


        ' The resource manager and the detail form are released on every path.
        ogestRes.Decharger()
        ogestRes = Nothing
        oFrm.Dispose()
        oFrm = Nothing

    End Sub

    ''' <summary>
    ''' Nothing is flagged unless the activity both loads and is deleted; the selection handler then
    ''' refreshes the buttons before _blnSuppression is set.
    ''' </summary>
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        If _oGestionOperation.Charger(p_Code) = True Then
            If _oGestionOperation.Supprimer = True Then
                _SaisieEnregistree = True
                Me.Grille_Selection_Change()
                _blnSuppression = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' The colour action is delegated to the manager; a failure shows a localised error box and
    ''' leaves the saved flag untouched.
    ''' </summary>
    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As CalreVo.Controls.VSDBListeCouleur.eTypeActionCouleur)

        If _oGestionOperation.Action_Gestion_Couleur(eTypeActionCouleur) = False Then
            Dim strMessage As String
            Dim strTitre As String

            strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2254", "Problème interne")
            MessageBox.Show(Me, strMessage, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            _SaisieEnregistree = True
        End If

    End Sub

#End Region
#Region "Actions Utilisateurs"

    ''' <summary>
    ''' Opens the compatible-machines form for the selected activity, editable only in
    ''' simple-modification mode, together with the picker's resource code. After it closes, the
    ''' copied tables and the grid are reloaded whatever the dialog returned. The form is closed and
    ''' disposed even when there is no selection or configuration fails.
    ''' </summary>
    Private Sub Action_Ref_Machines()
        Dim oFrm As New frmMachinesCompatibles(_oBag, _oPlanning)

        Dim intIdx As Integer = Me.Ligne_Courante
        Dim strCodeSelect As String

        If intIdx > -1 Then

            ' The code is read from the column at _IdxColonneCode, set to 2 in
            ' Formulaire_Generer_ListeChamp.
            strCodeSelect = gri_Liste.Item(intIdx, _IdxColonneCode)

            If oFrm.Formulaire_Configurer(strCodeSelect, _ModeSaisie = eModeSaisie.Modif_Simple, txt_Cod_Ressource.GetCode) Then
                oFrm.ShowDialog(Me)
                'Recharge le dataset local avec le dataset de l'entité.car il y a eu modif de la ressource
                _oPlanning.dsActivite.UNITE_OEUVRE.Clear()
                _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Copy)

                _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
                _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy)

                Me.Formulaire_Charger_Grille()

            End If
        End If
        oFrm.Formulaire_Fermer()
        oFrm.Dispose()
        oFrm = Nothing
    End Sub

    ''' <summary>
    ''' Only works once the form has finished loading. _blnChargement is held True for the whole
    ''' picker session, so setting the chosen code does not fire the lookup twice; the lookup is
    ''' called explicitly once instead.
    ''' </summary>
    Private Sub Action_Ouvrir_PickerRessource()
        Dim oPicker As New frmPickerCodeLib(_oBag)

        'Variable : ne pas lancer changement de code pdt le chargement du picker
        If _blnFormulaireCharger = False Then
            Exit Sub
        End If
        _blnChargement = True


        With oPicker
            .ds_ListeCodes = _oPlanning.dsRessource
            .Nom_DataTable = _oPlanning.dsRessource.RESSOURCE.TableName
            .Nom_Colonne_Code = _oPlanning.dsRessource.RESSOURCE.COD_RESSOURCEColumn.ColumnName
            .Nom_Colonne_Libelle = _oPlanning.dsRessource.RESSOURCE.LIB_RESSOURCEColumn.ColumnName
            ' The code column takes the picker box width minus the width used by the label.
            .Largeur_Colonne_Code = txt_Cod_Ressource.BoxWidth - txt_Cod_Ressource.LibelleBoxText_Width

            .FiltreGrille = ""
            .SelectionMultiplePermise = False
            If _oPlanning.Type_Planning = eTypePlanning.Maintenance Then
                .Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2278", "Sélection d'une Machine")
            Else
                .Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2279", "Sélection d'un(e) %1", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Libelle, eCleSysRegistre_Ressource.PluralRessourceLib))
            End If

            .Options_Visible = False

        End With

        ' The picker opens at the control's screen position, shifted right by the control width
        ' minus 16 pixels.
        Dim lPoint As Rectangle = txt_Cod_Ressource.RectangleToScreen(txt_Cod_Ressource.ClientRectangle)
        lPoint.X += (txt_Cod_Ressource.Width - 16)
        oPicker.Location = lPoint.Location
        oPicker.Code_Initial = txt_Cod_Ressource.GetCode
        oPicker.Formulaire_Configurer()

        If oPicker.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If oPicker._Code_Choisi IsNot Nothing AndAlso oPicker._Code_Choisi.Length > 0 Then
                txt_Cod_Ressource.SetCode(oPicker._Code_Choisi(0))
                ' Moves focus forward so the picker control leaves edit mode before the lookup
                ' runs.
                Me.Select(True, True)
                Me.Action_Recherche_Libelle_Ressource()
            End If
        Else
            txt_Cod_Ressource.Focus()
        End If

        oPicker.Dispose()
        oPicker = Nothing

        _blnChargement = False

    End Sub

    ''' <summary>
    ''' Checks the picker code against the planning's resource table. A known resource without a
    ''' work unit is refused with an error and every filter field is cleared; a resource with a work
    ''' unit becomes the machine filter. An unknown code clears the filters and warns only when the
    ''' code is not blank. The grid is always reloaded once _blnChargement is back to False.
    ''' </summary>
    Private Sub Action_Recherche_Libelle_Ressource()
        _blnChargement = True
        Dim oLig As dsRessource0.RESSOURCERow = _oPlanning.dsRessource.RESSOURCE.FindByCOD_RESSOURCE(txt_Cod_Ressource.GetCode)

        If Not oLig Is Nothing Then
            If oLig.COD_UNITE_OEUVRE.Trim.Length = 0 Then
                ' Example: resource M1 with a blank work unit shows this message, then the grid
                ' falls back to the work-unit filter or no filter.
                MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#2280", "Seules les machines dotées d'une unité d'œuvre peuvent être associées à une opération."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt_Cod_Ressource.SetCode(String.Empty)
                txt_Cod_Ressource.SetLibelle(String.Empty)
                _strFiltreMachine = String.Empty
                txt_Cod_Ressource.LbtnEnabled = False

            Else
                _strFiltreMachine = txt_Cod_Ressource.GetCode
                txt_Cod_Ressource.LbtnEnabled = True
            End If

        Else
            _strFiltrePermanent = String.Empty
            _strFiltreMachine = String.Empty
            txt_Cod_Ressource.LbtnEnabled = False
            If txt_Cod_Ressource.GetCode.Trim.Length > 0 Then
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#2281", "Le code machine n'existe pas"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        _blnChargement = False

        Me.Formulaire_Charger_Grille()

    End Sub

    ''' <summary>
    ''' Shows the selected resource read-only. If its form cannot be configured, the picker code is
    ''' cleared and the control validated.
    ''' </summary>
    Private Sub Action_Ouvrir_Detail_Ressource()
        Dim oFrm As New frmDetailRessource(_oBag, _oPlanning, Nothing, New claPaletteDP)

        If txt_Cod_Ressource.GetCode.Trim.Length() > 0 Then

            If oFrm.Formulaire_Configurer(eModeSaisie.Consultation, txt_Cod_Ressource.GetCode) = True Then

                oFrm.ShowDialog()

            Else
                txt_Cod_Ressource.SetCode(String.Empty)
                txt_Cod_Ressource.Validate()
            End If

        End If

        oFrm.Dispose()
        oFrm = Nothing

    End Sub

    ''' <summary>
    ''' Passes the selected activity code to the main form's task search.
    ''' </summary>
    Protected Overrides Sub Action_Rechercher_Taches()

        'Lance la recherche des tâches associées
        Dim oZoneDonnee As New claZoneDonnee("COD", "ACTIVITE", 1, 0, "")
        Dim strCode As String

        strCode = Me.Grille_Get_Code_Courant

        frmMain.DefInstance.Action_Rechercher_Taches(oZoneDonnee, strCode)

    End Sub

#End Region
#Region "Handlers Controles"

    ''' <summary>
    ''' Relays the manager's message requests to a modal box owned by this form. The user's choice
    ''' is returned through p_Args.Retour so the manager can act on the answer.
    ''' </summary>
    Private Sub _oGestionOperation_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oGestionOperation.Message
        Dim strMessage As DialogResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        p_Args.Retour = strMessage
    End Sub

    ''' <summary>
    ''' Same relay, without default button or options.
    ''' </summary>
    Private Sub _oGestionOperation_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oGestionOperation.Message_Court
        Dim strMessage As DialogResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
        p_Args.Retour = strMessage
    End Sub

    ''' <summary>
    ''' Opening the code from the picker shows the resource detail in consultation.
    ''' </summary>
    Private Sub txt_Cod_Ressource_Affiche_Code(ByRef sender As Object, ByVal e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelle) Handles txt_Cod_Ressource.Affiche_Code
        Action_Ouvrir_Detail_Ressource()
    End Sub

    ''' <summary>
    ''' Ignores changes made by the form itself while _blnChargement is True.
    ''' </summary>
    Private Sub txt_Cod_Ressource_Changement_Code(ByRef sender As Object, ByRef e As System.EventArgs) Handles txt_Cod_Ressource.Changement_Code
        If _blnChargement = False Then
            Me.Action_Recherche_Libelle_Ressource()
        End If
    End Sub

    Private Sub txt_Cod_Ressource_Demande_Filtrage(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelleFiltrage) Handles txt_Cod_Ressource.Demande_Filtrage
    End Sub

    ''' <summary>
    ''' Each picker the control creates is replaced by a resource picker with all filters and
    ''' options removed and the options panel hidden.
    ''' </summary>
    Private Sub txt_Cod_Ressource_NouveauCodeLibellePicker(ByRef sender As Object, ByVal e As System.EventArgs) Handles txt_Cod_Ressource.NouveauCodeLibellePicker

        DirectCast(sender, VsCodeLibellePicker).Picker = New frmPickerRessource(_oBag, _oPlanning)
        DirectCast(sender, VsCodeLibellePicker).SupprimmeFiltre(-1)
        DirectCast(sender, VsCodeLibellePicker).SupprimmeOption(-1)
        DirectCast(sender, VsCodeLibellePicker).Picker.Options_Visible = False
    End Sub

#End Region

End Class
