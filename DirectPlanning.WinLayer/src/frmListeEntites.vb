' Lists the entities of one entity number from the planning's entity data in a grid whose columns
' come from that entity's configuration. The grid shows a colour, a code and a label column, a
' column for each labelled parameter slot, and a code and label pair for each linked entity that
' is switched on. The constructor only sets defaults, so Formulaire_Configurer must be called
' before display. It loads the configuration, copies the filtered rows into a private dataset with
' extra display columns, builds the columns, the grid and the reference entries, and then runs the
' base configuration. Adding, editing and deleting go through frmDetailEntite dialogs or the
' management object, and the results are copied back into the local rows. _blnActualisePlanning is
' raised whenever the underlying data may have changed, so the caller can read Actualise_Planning
' after the dialog closes.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

''' -----------------------------------------------------------------------------
''' Class        : Form.frmListeEntites
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Gestion de la liste des entites
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Partial Public Class frmListeEntites
    Inherits frmAdvListeRoot
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Numéro de l'entite gérée dans ce formulaire
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Private _intNumEntite As Integer

    ''' <summary>
    ''' Declared WithEvents so that the Message and Message_Court handlers at the end show its
    ''' prompts with this form as owner. It stays read-only except inside Action_Supprimer.
    ''' </summary>
    Private WithEvents _oclaGestionEntite As claAppGestionEntite
    ''' <summary>
    ''' Holds the configuration of the displayed entity number. Formulaire_Configurer replaces it
    ''' with a loaded, read-only instance. The grid load and the new and edit paths then read
    ''' parameter labels and types from it.
    ''' </summary>
    Private _oclaConfigEntite As New claAppGestionConfigEntite

    ''' <summary>
    ''' Maps a linked entity number (1 to 9) to the display position of its COD_ENTITE_LIEE column.
    ''' It is cleared at the start of each column rebuild because SortedList.Add throws on a key
    ''' that is already present, and the columns are generated more than once.
    ''' </summary>
    Private _tabIdxColonneCodes As New SortedList(Of Integer, Integer)

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="frmListeEntites" />.
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As claAppPlanning)
        ' The base class receives the bag and planning first. The fields below are defaults set
        ' before Formulaire_Initialiser. Formulaire_Configurer later overrides the sort, the
        ' permanent filter and, for entity numbers above 1, the registry key.
        MyBase.New(p_oBag, p_oPlanning)
        InitializeComponent()
        _oBag = p_oBag
        _intNumEntite = 0
        _strMapping = "ENTITE"
        _ColumnIdx_Couleur = -1
        _IdxColonneCode = 0
        _NomColonneCode = "COD_ENTITE"
        ' Points at the whole planning entity dataset until f_Datasets_Modifier replaces it with a
        ' filtered private copy.
        _dsSource = p_oPlanning.dsEntite
        _blnAfficheBoutonOrdre = False
        _blnGestionInactif = False
        Affiche_Bouton_Colonnes = True
        _strMappingInactif = ""
        _strFiltre = String.Empty
        _strNomColonneFiltre = String.Empty
        _eChapitreSauvegarde = eChapitreSysRegistre.General
        _eSousChapitreSauvegarde = eSousChapitreSysRegistre_General.Liste_Colonnes_Entite
        ' Default key for entity 1. Formulaire_Configurer shifts it for higher entity numbers.
        _eCleSauvegarde = eCleSysRegistre_Liste_Colonnes.Entite_1
        _oclaGestionEntite = New claAppGestionEntite(_oBag, _oPlanning)
        ' Kept read-only here. Action_Supprimer switches it to writable only for the duration of a
        ' delete.
        _oclaGestionEntite.Lecture_Seule = True
        _blnActualisePlanning = False
        Formulaire_Initialiser()
    End Sub
    ''' <summary>
    ''' Raised by a delete, a colour change, a detail dialog that reports modified data, or a nested
    ''' list that reports the same. It is never reset inside this form.
    ''' </summary>
    Private _blnActualisePlanning As Boolean
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Configurer le formulaire pour l'entite qui doit être gérée
    ''' </summary>
    ''' <param name="p_Mode"></param>
    ''' <param name="p_NumEntite"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Overloads Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_NumEntite As Integer) As Boolean
        ' The steps must run in this order: the entity number and filter come first, then the
        ' dataset copy, then the columns, then the grid, then the references, and the base
        ' configuration runs last.
        _intNumEntite = p_NumEntite
        ' Each entity number uses the enum member that follows Entite_1 by number minus one, so
        ' the enum values must be consecutive. For example, p_NumEntite = 3 gives Entite_1 + 2.
        ' Numbers 0 and 1 keep Entite_1.
        If _intNumEntite > 1 Then _eCleSauvegarde = CType(eCleSysRegistre_Liste_Colonnes.Entite_1 + _intNumEntite - 1, eCleSysRegistre_Liste_Colonnes)
        _strTri = "COD_ENTITE"
        ' Restricts the view to rows with this entity number. f_Datasets_Modifier also uses it as
        ' the DataView row filter, so only these rows reach the local copy.
        _strFiltrePermanent = "NUM_ENTITE = " & p_NumEntite.ToString()
        ' A nested list opened by Action_ref_Calendrier has already set Colonne_Filtrage.
        ' Otherwise the filter column defaults to the code column.
        If _strNomColonneFiltre = String.Empty Then _strNomColonneFiltre = "COD_ENTITE"
        ' The flag is cleared while the columns and grid are rebuilt and raised again just before
        ' the base configuration.
        _blnFormulaireCharger = False
        _oclaConfigEntite = New claAppGestionConfigEntite(_oBag, _oPlanning)
        _oclaConfigEntite.Lecture_Seule = True
        ' The title is replaced only when the configuration loads. Otherwise the form keeps its
        ' existing text.
        If _oclaConfigEntite.Charger(p_NumEntite) Then
            Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2255", "Liste des entités '%1'", _oclaConfigEntite.Enregistrement.LABEL_ENTITE)
        End If
        ' f_Datasets_Modifier already generates the column list once and ignores the result. The
        ' call just below generates it again, and a failure there aborts configuration.
        f_Datasets_Modifier(_oclaConfigEntite)
        If Formulaire_Generer_ListeChamp() = False Then
            Return (False)
        End If
        f_Lecture_Colonne_Registre()
        If Formulaire_Initialiser_Grille() = False Then
            Return (False)
        End If
        Formulaire_Generer_Reference()
        _blnFormulaireCharger = True
        If MyBase.Formulaire_Configurer(p_Mode) = False Then
            Return (False)
        End If
        ' Users without the CONFIGURATION role get consultation mode. This is applied after the
        ' base configuration, so it is the last mode set.
        If _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.CONFIGURATION) = False Then Mode_Consultation()
        Return (True)

    End Function
#Region " Formulaire "

#Region " Généraux "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Surcharger la génération de la liste des colonnes
    ''' </summary>
    ''' <returns>TRUE si la méthode est correctement exécutée</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean
        Dim oCol As Colonne
        Dim shtNbColVis As Integer = 0
        Dim intLargeur As Integer
        ' The base list is produced first, and everything below only adjusts the returned columns.
        ' If the base fails, the method returns False without touching the form width.
        _tabIdxColonneCodes.Clear()
        If MyBase.Formulaire_Generer_ListeChamp Then
            ' The colour column is forced to position 0 at 50 px, its value hidden, typed Integer.
            ' _ColumnIdx_Couleur = 0 matches that position.
            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.COULEURColumn.ColumnName)
            oCol.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", String.Empty)
            oCol.blnVisible = True
            oCol.blnModifiable = False
            oCol.typType = GetType(Integer)
            oCol.blnValeurVisible = False
            oCol.intWidth = 50
            _ColumnIdx_Couleur = 0
            _tabListeColonnes.Set_Ordre_Colonne(oCol, 0)

            ' A separate configuration instance is loaded for the current entity number. If it
            ' cannot be loaded, the method returns False before any parameter or link column is
            ' set up.
            Dim oclaConfigEntite As New claAppGestionConfigEntite(_oBag, _oPlanning)
            If oclaConfigEntite.Charger(_intNumEntite) = False Then Return (False)

            ' NUM_ENTITE is hidden because the permanent filter makes it the same on every row.
            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.NUM_ENTITEColumn.ColumnName)
            oCol.blnVisualisable = False
            ' The code column goes to position 1, and _IdxColonneCode = 1 matches.
            ' Action_ref_Calendrier reads the current code from that grid column.
            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.COD_ENTITEColumn.ColumnName)
            oCol.strTitre = oclaConfigEntite.Enregistrement.LABEL_COD_ENTITE
            oCol.intWidth = 90
            oCol.blnModifiable = False
            oCol.blnAutoSize = False
            _IdxColonneCode = 1
            _tabListeColonnes.Set_Ordre_Colonne(oCol, 1)
            oCol.blnVisible = True

            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.LIB_ENTITEColumn.ColumnName)
            oCol.strTitre = oclaConfigEntite.Enregistrement.LABEL_LIB_ENTITE
            oCol.intWidth = 150
            oCol.blnModifiable = False
            oCol.blnAutoSize = True
            _tabListeColonnes.Set_Ordre_Colonne(oCol, 2)
            oCol.blnVisible = True

            ' shtNbColVis is the next free display position. Positions 0 to 2 hold the fixed
            ' columns, and each parameter or link column shown takes the next one.
            shtNbColVis = 3
            If oclaConfigEntite.EstCharger Then
                ' For each of the ten parameter slots, the raw DONNEE_PARAM column is always
                ' hidden. The SUP_ display column exists only for labelled slots added by
                ' f_Datasets_Modifier, hence the Nothing check. Example: if only slots 2 and 5
                ' have labels, slot 2 goes to position 3, slot 5 to position 4, and shtNbColVis
                ' ends at 5.
                For intBcl As Integer = 1 To 10
                    oCol = _tabListeColonnes.Find("DONNEE_PARAM_" & intBcl.ToString)
                    oCol.blnVisualisable = False
                    oCol.blnVisible = False
                    oCol = _tabListeColonnes.Find("SUP_DONNEE_PARAM_" & intBcl.ToString)
                    If Not (oCol Is Nothing) Then
                        oCol.strTitre = CStr(oclaConfigEntite.Enregistrement("LABEL_PARAM_" & intBcl.ToString))
                        If oCol.strTitre.Trim.Length > 0 Then
                            oCol.blnVisible = True
                            oCol.blnAutoSize = False
                            oCol.intWidth = 115
                            _tabListeColonnes.Set_Ordre_Colonne(oCol, shtNbColVis)
                            shtNbColVis += 1
                            oCol.blnVisualisable = True
                            ' The cell type and format follow the slot's configured zone type, the
                            ' same type used when the column was created in f_Datasets_Modifier.
                            oCol.typType = f_SetTypeZone(CType(oclaConfigEntite.Enregistrement.TYPE_PARAM(intBcl), eNumTypeZone))
                            oCol.ZeroValue = eTextBoxZero.BlankIsZero
                            oCol.StringFormat = f_SetFormatZone(CType(oclaConfigEntite.Enregistrement.TYPE_PARAM(intBcl), eNumTypeZone))
                        Else
                            oCol.blnVisualisable = False
                        End If
                    End If

                Next

                ' A link slot is shown only when this entity's configuration sets
                ' FLAG_LIAISON_ENTITE_n and the linked entity's configuration loads. Its code
                ' column position is recorded in _tabIdxColonneCodes. Example: if parameters end
                ' at position 4 and link 2 is on, COD_ENTITE_LIEE_2 goes to 5 (key 2, value 5) and
                ' SUP_LIB_ENTITE_2 to 6.
                For intBcl As Integer = 1 To 9
                    If oclaConfigEntite.Enregistrement("FLAG_LIAISON_ENTITE_" & intBcl.ToString) = True Then

                        Dim oclaConfigLiaison As New claAppGestionConfigEntite(_oBag, _oPlanning)
                        oclaConfigLiaison.Lecture_Seule = True
                        If oclaConfigLiaison.Charger(intBcl) Then
                            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.Columns("COD_ENTITE_LIEE_" & intBcl.ToString).ColumnName)
                            oCol.strTitre = oclaConfigLiaison.Enregistrement.LABEL_COD_ENTITE
                            ' The header width is the measured title text plus 15 px of padding.
                            ' The Using block releases the Graphics object on every pass.
                            Using oGraphics As System.Drawing.Graphics = Me.CreateGraphics()
                                oCol.intWidth = CInt(oGraphics.MeasureString(oCol.strTitre, Me.gri_Liste.HeaderFont).Width + 15)
                            End Using
                            oCol.blnModifiable = True
                            oCol.blnAutoSize = False
                            _tabListeColonnes.Set_Ordre_Colonne(oCol, shtNbColVis)
                            oCol.blnVisible = True
                            oCol.blnVisualisable = True
                            _tabIdxColonneCodes.Add(intBcl, shtNbColVis)
                            shtNbColVis += 1

                            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.Columns("SUP_LIB_ENTITE_" & intBcl.ToString).ColumnName)
                            oCol.strTitre = oclaConfigLiaison.Enregistrement.LABEL_LIB_ENTITE
                            oCol.intWidth = 110
                            oCol.blnModifiable = True
                            oCol.blnAutoSize = False
                            _tabListeColonnes.Set_Ordre_Colonne(oCol, shtNbColVis)
                            oCol.blnVisible = True
                            oCol.blnVisualisable = True
                            shtNbColVis += 1
                        Else
                            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.Columns("COD_ENTITE_LIEE_" & intBcl.ToString).ColumnName)
                            oCol.blnVisualisable = False
                            oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.Columns("SUP_LIB_ENTITE_" & intBcl.ToString).ColumnName)
                            oCol.blnVisualisable = False
                        End If
                        ' The linked configuration is unloaded whether or not it loaded, so the
                        ' instance is released on every pass.
                        oclaConfigLiaison.Decharger()
                    Else
                        oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.Columns("COD_ENTITE_LIEE_" & intBcl.ToString).ColumnName)
                        oCol.blnVisualisable = False
                        oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.Columns("SUP_LIB_ENTITE_" & intBcl.ToString).ColumnName)
                        oCol.blnVisualisable = False
                    End If
                Next

                ' The memo column is hidden whenever the configuration is loaded.
                oCol = _tabListeColonnes.Find(_oPlanning.dsEntite.ENTITE.MEMO_ENTITEColumn.ColumnName)
                oCol.blnVisualisable = False

            End If
            oclaConfigEntite.Decharger()
        Else
            Return False
        End If


        ' Sums the widths of all columns marked visualisable. Example: with only the colour, code
        ' and label columns, 50 + 90 + 150 = 290, so the form becomes 320 px wide. A total of at
        ' least the primary screen width caps the form at the screen width.
        For CptToto As Integer = 0 To _tabListeColonnes.Count(False) - 1
            If _tabListeColonnes.Item(CptToto).blnVisualisable Then
                intLargeur += _tabListeColonnes.Item(CptToto).intWidth
            End If
        Next

        If intLargeur < Screen.PrimaryScreen.Bounds.Size.Width Then
            Me.Width = 30 + intLargeur
        Else
            Me.Width = Screen.PrimaryScreen.Bounds.Size.Width()
        End If

        Return (True)

    End Function

    ''' <summary>
    ''' Fills the display column of every labelled parameter slot before the base class loads the
    ''' grid. The SUP_DONNEE_PARAM_n columns exist because f_Datasets_Modifier adds one per labelled
    ''' slot from the same configuration.
    ''' </summary>
    Public Overrides Function Formulaire_Charger_Grille(Optional ByVal p_blnRefresh As Boolean = True) As Boolean

        Dim pLstNumParam As New List(Of Integer)

        ' Indexed by slot number 1 to 10. The array has 11 elements, so index 0 is never used.
        Dim pLstTypeParam(10) As eNumTypeZone

        For intparam As Integer = 1 To 10
            If _oclaConfigEntite.Enregistrement("LABEL_PARAM_" & intparam.ToString).ToString.Trim.Length > 0 Then
                pLstNumParam.Add(intparam)
                pLstTypeParam(intparam) = CType(_oclaConfigEntite.Enregistrement("TYPE_PARAM_" & intparam.ToString), eNumTypeZone)
            End If
        Next

        For Each pRow As DataRow In Me._dsSource.Tables("ENTITE").Rows
            For Each intparam As Integer In pLstNumParam
                ' Each display value is GetDataDefaut of the slot's zone type applied to the raw
                ' DONNEE_PARAM text of the row.
                pRow("SUP_DONNEE_PARAM_" & intparam.ToString) = claDataZoneParametrable.GetDataDefaut(pLstTypeParam(intparam), CStr(pRow("DONNEE_PARAM_" & intparam.ToString)))
            Next
        Next

        Return MyBase.Formulaire_Charger_Grille(p_blnRefresh)

    End Function

    ''' <summary>
    ''' Sets a row's linked label for entity number p_intEntite by looking up LIB_ENTITE in the
    ''' planning dataset by that number and the row's linked code. A blank code gives an empty
    ''' label.
    ''' </summary>
    Public Sub SUP_LIB_ENTITE(ByRef p_Row As DataRow, ByVal p_intEntite As Integer)
        Try
            Dim pCodeEntite As String = CStr(p_Row("COD_ENTITE_LIEE_" & p_intEntite.ToString()))
            If Not pCodeEntite Is Nothing AndAlso pCodeEntite.Trim.Length > 0 Then
                p_Row("SUP_LIB_ENTITE_" & p_intEntite.ToString()) = _oPlanning.dsEntite.ENTITE.Select("NUM_ENTITE = " & p_intEntite.ToString & " AND " & _
                                                                        "COD_ENTITE = " & sqltools.PrepareString(pCodeEntite), "")(0)("LIB_ENTITE")

            Else
                p_Row("SUP_LIB_ENTITE_" & p_intEntite.ToString()) = String.Empty

            End If
        Catch ex As Exception
            p_Row("SUP_LIB_ENTITE_" & p_intEntite.ToString()) = String.Empty

        End Try

    End Sub


    ''' <summary>
    ''' Surchargé afin de traduire les libellés
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Générer les actions du formulaire
    ''' </summary>
    ''' <returns>TRUE si la méthode est correctement exécutée</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Function Formulaire_Generer_Action() As Boolean
        ' The form adds no actions of its own and reports success.
        Return (True)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Générer les références du formulaire
    ''' </summary>
    ''' <returns>TRUE si la méthode est correctement exécutée</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Function Formulaire_Generer_Reference() As Boolean
        ' Adds a reference entry for each higher-numbered entity whose configuration links back to
        ' this one. Example: while showing entity 2, if entity 4's configuration has
        ' FLAG_LIAISON_ENTITE_2 set, an entry labelled with entity 4's name calls
        ' Action_ref_Calendrier_4.
        Dim oConfigRef As New claAppGestionConfigEntite(_oBag, _oPlanning)
        Dim oConfigLiaison As New claAppGestionConfigEntite(_oBag, _oPlanning)
        oConfigRef.Lecture_Seule = True
        oConfigLiaison.Lecture_Seule = True
        ' While the entity number is still 0 (the constructor default), no reference is added.
        If _intNumEntite > 0 Then
            If oConfigRef.Charger(_intNumEntite) Then
                ' Only numbers from _intNumEntite + 1 up to 9 are scanned, so entity 9 gets no
                ' references and lower-numbered entities are never offered.
                For intBcl As Integer = _intNumEntite + 1 To 9
                    If oConfigLiaison.Charger(intBcl) = True _
                        AndAlso CBool(oConfigLiaison.Enregistrement("FLAG_LIAISON_ENTITE_" & _intNumEntite.ToString)) = True Then
                        Select Case intBcl
                            Case 1
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_1)
                            Case 2
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_2)
                            Case 3
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_3)
                            Case 4
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_4)
                            Case 5
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_5)
                            Case 6
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_6)
                            Case 7
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_7)
                            Case 8
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_8)
                            Case 9
                                Formulaire_Ajoute_Reference(oConfigLiaison.Enregistrement.LABEL_ENTITE, My.Resources.Images.Box_Green2_16, AddressOf Action_ref_Calendrier_9)
                        End Select
                    End If
                    ' The linked configuration is unloaded on every pass, whether or not it
                    ' matched.
                    oConfigLiaison.Decharger()
                Next
            End If
            oConfigRef.Decharger()
        End If
        Return (True)
    End Function

#End Region

    ''' <summary>
    ''' Modifier l'enregistrement selectionné
    ''' </summary>
    ''' <param name="p_Dupliquer"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        ' The detail dialog opens in consultation, duplication or edition mode. Subscribing to
        ' Modification_Entite_Liee lets link changes made inside the dialog update the local rows.
        ' The handler is removed before the dialog is disposed.
        Dim frmDetail As New frmDetailEntite(_oBag, _oPlanning, Me, New claPaletteDP)
        AddHandler frmDetail.Modification_Entite_Liee, AddressOf Action_Modification_Entite_Liee
        If _blnModeConsultation Then
            frmDetail.Formulaire_Configurer(eModeSaisie.Consultation, _intNumEntite, CStr(p_Code))
        Else

            If p_Dupliquer Then
                frmDetail.Formulaire_Configurer(eModeSaisie.Duplication, _intNumEntite, CStr(p_Code))
            Else
                frmDetail.Formulaire_Configurer(eModeSaisie.Edition, _intNumEntite, CStr(p_Code))
            End If
        End If
        ' Only an OK result copies values back into the local dataset. Example: in edition, the
        ' single row matching the code and entity number receives the label, colour, nine link
        ' pairs and labelled parameters. If no row or more than one matches, nothing is copied.
        If frmDetail.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _SaisieEnregistree = True
            If p_Dupliquer Then
                ' Rows.Add takes the record's values in column order. The SUP_DONNEE_PARAM columns
                ' come after them in the local table and get default values, so they are computed
                ' just below.
                Dim Row As DataRow = Me._dsSource.Tables("ENTITE").Rows.Add(frmDetail.ClasseGestion.Enregistrement.ItemArray)
                For intbcl As Integer = 1 To 10
                    If _oclaConfigEntite.Enregistrement.LABEL_PARAM(intbcl).Trim.Length > 0 Then
                        Row("DONNEE_PARAM_" & intbcl.ToString) = frmDetail.ClasseGestion.Enregistrement("DONNEE_PARAM_" & intbcl.ToString)
                        Row("SUP_DONNEE_PARAM_" & intbcl.ToString) = claDataZoneParametrable.GetDataDefaut(CType(_oclaConfigEntite.Enregistrement("TYPE_PARAM_" & intbcl.ToString), eNumTypeZone), _
                                                                                                            CStr(frmDetail.ClasseGestion.Enregistrement("DONNEE_PARAM_" & intbcl.ToString)))

                    End If
                Next
            Else
                Dim oRowTmp() As DataRow = Me._dsSource.Tables("ENTITE").Select("COD_ENTITE = " & sqltools.PrepareString(frmDetail.ClasseGestion.Enregistrement.COD_ENTITE) & " AND NUM_ENTITE = " & _intNumEntite.ToString)
                If oRowTmp.Length = 1 Then
                    oRowTmp(0)("LIB_ENTITE") = frmDetail.ClasseGestion.Enregistrement.LIB_ENTITE
                    oRowTmp(0)("COULEUR") = frmDetail.ClasseGestion.Enregistrement.COULEUR
                    For intbcl As Integer = 1 To 9
                        oRowTmp(0)("COD_ENTITE_LIEE_" & intbcl.ToString) = frmDetail.ClasseGestion.Enregistrement.COD_ENTITE_LIEE(intbcl)
                        oRowTmp(0)("SUP_LIB_ENTITE_" & intbcl.ToString) = frmDetail.ClasseGestion.Enregistrement("SUP_LIB_ENTITE_" & intbcl.ToString)
                    Next
                    For intbcl As Integer = 1 To 10
                        If _oclaConfigEntite.Enregistrement.LABEL_PARAM(intbcl).Trim.Length > 0 Then
                            oRowTmp(0)("DONNEE_PARAM_" & intbcl.ToString) = frmDetail.ClasseGestion.Enregistrement("DONNEE_PARAM_" & intbcl.ToString)
                            oRowTmp(0)("SUP_DONNEE_PARAM_" & intbcl.ToString) = claDataZoneParametrable.GetDataDefaut(CType(_oclaConfigEntite.Enregistrement("TYPE_PARAM_" & intbcl.ToString), eNumTypeZone), _
                                                                                                                       CStr(frmDetail.ClasseGestion.Enregistrement("DONNEE_PARAM_" & intbcl.ToString)))
                        End If
                    Next
                End If
            End If
        End If
        ' _blnActualisePlanning is raised whenever the dialog reports modified data, whatever the
        ' dialog result. The management class is cancelled and unloaded in every case.
        frmDetail.ClasseGestion.Annuler()
        If frmDetail.Donnees_Modifiees Then _blnActualisePlanning = True
        frmDetail.ClasseGestion.Decharger()
        ' The grid is refreshed so the edited row values show at once.
        Me.gri_Liste.Refresh()
        RemoveHandler frmDetail.Modification_Entite_Liee, AddressOf Action_Modification_Entite_Liee
        frmDetail.Dispose()
        frmDetail = Nothing
    End Sub

    ''' <summary>
    ''' Ajouter un nouvel enregistrement
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Nouveau()
        ' Each Nouvelle_Entite raised by the dialog adds a row through Action_Nouvelle_Entite. The
        ' handler is removed before disposal.
        Dim frmDetail As New frmDetailEntite(_oBag, _oPlanning, Me, New claPaletteDP)
        AddHandler frmDetail.Nouvelle_Entite, AddressOf Action_Nouvelle_Entite
        ' When this list was opened as a filtered child, the new entity is forced to link to the
        ' parent code. The link number is the last character of the filter column name: for
        ' example, "COD_ENTITE_LIEE_3" gives 3.
        If Not _strFiltre Is Nothing AndAlso Not _strNomColonneFiltre Is Nothing AndAlso _strFiltre.Trim.Length > 0 AndAlso _strNomColonneFiltre.Trim.Length > 0 Then
            frmDetail.Cod_Liaison_Force = _strFiltre
            frmDetail.Num_Liaison_Force = Integer.Parse(_strNomColonneFiltre.Substring(_strNomColonneFiltre.Length - 1, 1))
        End If
        frmDetail.Formulaire_Configurer(eModeSaisie.Insertion, _intNumEntite, "")
        If frmDetail.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The row may already exist because Action_Nouvelle_Entite can add it during the
            ' dialog. It is reused in that case, otherwise added, and its labelled parameters are
            ' then refreshed.
            Dim oRowTmp() As DataRow = Me._dsSource.Tables("ENTITE").Select("COD_ENTITE = " & sqltools.PrepareString(frmDetail.ClasseGestion.Enregistrement.COD_ENTITE) & " AND NUM_ENTITE = " & _intNumEntite.ToString)
            Dim Row As DataRow
            If oRowTmp.Length = 0 Then
                Row = Me._dsSource.Tables("ENTITE").Rows.Add(frmDetail.ClasseGestion.Enregistrement.ItemArray)
            Else
                Row = oRowTmp(0)
            End If
            For intbcl As Integer = 1 To 10
                If _oclaConfigEntite.Enregistrement.LABEL_PARAM(intbcl).Trim.Length > 0 Then
                    Row("DONNEE_PARAM_" & intbcl.ToString) = frmDetail.ClasseGestion.Enregistrement("DONNEE_PARAM_" & intbcl.ToString)
                    Row("SUP_DONNEE_PARAM_" & intbcl.ToString) = claDataZoneParametrable.GetDataDefaut(CType(_oclaConfigEntite.Enregistrement("TYPE_PARAM_" & intbcl.ToString), eNumTypeZone), _
                                                                                                       CStr(frmDetail.ClasseGestion.Enregistrement("DONNEE_PARAM_" & intbcl.ToString)))

                End If
            Next
        End If
        frmDetail.ClasseGestion.Annuler()
        frmDetail.ClasseGestion.Decharger()
        RemoveHandler frmDetail.Nouvelle_Entite, AddressOf Action_Nouvelle_Entite
        frmDetail.Dispose()
        frmDetail = Nothing
    End Sub
    Private Sub Action_Nouvelle_Entite(ByRef sender As Object, ByRef e As EventNouvelleEntite)
        ' An event whose code already exists for the event's entity number is ignored, so no
        ' duplicate row is added.
        If Me._dsSource.Tables("ENTITE").Select("COD_ENTITE = " & sqltools.PrepareString(e.Code) & " AND NUM_ENTITE = " & e.NumEntite.ToString).Length > 0 Then Exit Sub
        Dim row As DataRow = Me._dsSource.Tables("ENTITE").Rows.Add(e.ItemArray)
        For intbcl As Integer = 1 To 10
            If _oclaConfigEntite.Enregistrement.LABEL_PARAM(intbcl).Trim.Length > 0 Then
                ' Display values come from the raw DONNEE_PARAM values copied from the event,
                ' computed for labelled slots only.
                row("SUP_DONNEE_PARAM_" & intbcl.ToString) = claDataZoneParametrable.GetDataDefaut(CType(_oclaConfigEntite.Enregistrement("TYPE_PARAM_" & intbcl.ToString), eNumTypeZone), _
                                                                                                   CStr(row("DONNEE_PARAM_" & intbcl.ToString)))

            End If
        Next
    End Sub

    ''' <summary>
    ''' Supprimer l'enregistrement selectionné
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        Dim Row() As DataRow
        ' The management object is made writable only for this delete. The end of the method
        ' always unloads it and restores read-only, even when loading fails.
        _oclaGestionEntite.Lecture_Seule = False
        If Me._oclaGestionEntite.Charger(Me._intNumEntite, CStr(p_Code)) Then
            With Me._oclaGestionEntite
                ' The record is deleted only after it loads and validates. A refused delete shows
                ' the object's last message if it is not blank.
                If .Valider() Then
                    If Me._oclaGestionEntite.Supprimer Then
                        Row = Me._dsSource.Tables("ENTITE").Select("COD_ENTITE = " & sqltools.PrepareString(CStr(p_Code)) & " AND NUM_ENTITE = " & _
                                    Me._intNumEntite.ToString)
                        If Row.Length = 1 Then
                            ' Only the local copy built by f_Datasets_Modifier is marked deleted
                            ' here. Setting Actualise_Planning tells the caller the planning needs
                            ' refreshing.
                            Row(0).Delete()
                            _blnSuppression = True
                            _blnActualisePlanning = True
                        End If
                    Else
                        If Me._oclaGestionEntite.Dernier_Message.Trim.Length <> 0 Then
                            MessageBox.Show(Me._oclaGestionEntite.Dernier_Message, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                    End If
                End If
            End With
        End If
        Me._oclaGestionEntite.Decharger()
        _oclaGestionEntite.Lecture_Seule = True
    End Sub

    ''' <summary>
    ''' Gestion des couleurs
    ''' </summary>
    ''' <param name="eTypeActionCouleur"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As eTypeActionCouleur)
        ' The colour action covers the whole entity number. Failure shows a localised error, and
        ' success raises the refresh flag.
        If Not _oclaGestionEntite.Action_Gestion_Couleur(_intNumEntite, eTypeActionCouleur) Then
            Dim _strMessage As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            Dim _strTitre As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#2254", "Problème interne")
            MessageBox.Show(Me, _strMessage, _strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            _blnActualisePlanning = True
        End If
        ' In both cases the local copy is rebuilt from the planning dataset and the grid reloaded,
        ' so the grid shows the colours now held there.
        f_Datasets_Modifier(_oclaConfigEntite)
        Me.Formulaire_Charger_Grille()
        _SaisieEnregistree = True
    End Sub


    ''' <summary>
    ''' Needs a current row and reads its code from the code column. It opens a new list for
    ''' p_NumEntite filtered on COD_ENTITE_LIEE_&lt;this number&gt; in the same mode. Example: from
    ''' entity 2 on code "A", entry 4 lists entity 4 rows whose COD_ENTITE_LIEE_2 is "A".
    ''' </summary>
    Private Sub Action_ref_Calendrier(ByVal p_NumEntite As Integer)
        If Ligne_Courante() < 0 Then Exit Sub
        Dim pCodeEntite As String = CStr(gri_Liste(Ligne_Courante, Me._IdxColonneCode))
        Me.Cursor = Cursors.WaitCursor
        Dim pForm As New frmListeEntites(_oBag, _oPlanning)
        pForm.Filtre = pCodeEntite
        pForm.Colonne_Filtrage = "COD_ENTITE_LIEE_" & _intNumEntite.ToString
        pForm.Formulaire_Configurer(Me._ModeSaisie, p_NumEntite)
        Me.Cursor = Cursors.Default
        pForm.ShowDialog(Me)
        ' The refresh flag of the nested list is passed up, so a change several levels deep still
        ' reaches the original caller.
        If pForm.Actualise_Planning Then _blnActualisePlanning = True
        pForm.Dispose()
        pForm = Nothing
    End Sub

    ''' <summary>
    ''' These parameterless wrappers give Formulaire_Ajoute_Reference one target per entity number,
    ''' each fixing the number passed to Action_ref_Calendrier.
    ''' </summary>
    Public Sub Action_ref_Calendrier_1()
        Action_ref_Calendrier(1)
    End Sub
    Public Sub Action_ref_Calendrier_2()
        Action_ref_Calendrier(2)
    End Sub
    Public Sub Action_ref_Calendrier_3()
        Action_ref_Calendrier(3)
    End Sub
    Public Sub Action_ref_Calendrier_4()
        Action_ref_Calendrier(4)
    End Sub
    Public Sub Action_ref_Calendrier_5()
        Action_ref_Calendrier(5)
    End Sub
    Public Sub Action_ref_Calendrier_6()
        Action_ref_Calendrier(6)
    End Sub
    Public Sub Action_ref_Calendrier_7()
        Action_ref_Calendrier(7)
    End Sub
    Public Sub Action_ref_Calendrier_8()
        Action_ref_Calendrier(8)
    End Sub
    Public Sub Action_ref_Calendrier_9()
        Action_ref_Calendrier(9)
    End Sub

    ''' <summary>
    ''' For each local row whose code equals the event's source code, the linked label is looked up
    ''' in the planning dataset by the modified number and code. The linked code is then stored in
    ''' the matching slot.
    ''' </summary>
    Private Sub Action_Modification_Entite_Liee(ByRef sender As Object, ByRef e As EventDetailEntite)
        Dim pRow As DataRow
        For Each pRow In _dsSource.Tables("ENTITE").Rows
            If pRow("COD_ENTITE") = e.CodeEntiteSource Then
                pRow("SUP_LIB_ENTITE_" & e.NumEntiteModifiee.ToString) = _oPlanning.dsEntite.ENTITE.Select("NUM_ENTITE = " & e.NumEntiteModifiee.ToString & " AND " & _
                                                                                                                "COD_ENTITE = " & sqltools.PrepareString(e.CodeEntiteModifiee), "")(0)("LIB_ENTITE")

                pRow("COD_ENTITE_LIEE_" & e.NumEntiteModifiee.ToString) = e.CodeEntiteModifiee
            End If
        Next
    End Sub
    Protected Overrides Sub Action_Rechercher_Taches()
        ' The search receives a descriptor for this entity number along with the current grid
        ' code.
        Dim pClasseAppel As New claZoneDonnee("COD", "ENTITE", _intNumEntite, 0, "")
        Dim pCode As String

        pCode = Grille_Get_Code_Courant()

        frmMain.DefInstance.Action_Rechercher_Taches(pClasseAppel, pCode)

        ' Hooks the main form's search window so the list rebuilds when the search changes data.
        ' Form_Recherche_Closing removes both handlers.
        AddHandler frmMain.DefInstance.frmRechercherTache.Actualise_Liste, AddressOf Actualise_Liste
        AddHandler frmMain.DefInstance.frmRechercherTache.Form_Closing, AddressOf Form_Recherche_Closing

        ' The list is rebuilt right away and the previous code reselected, so the grid keeps its
        ' position.
        f_Datasets_Modifier(_oclaConfigEntite)
        Me.Formulaire_Charger_Grille()
        Grille_Selectionner_Code(pCode)

    End Sub

    ''' <summary>
    ''' Holds the private copy of the filtered entity rows. It is replaced on each call to
    ''' f_Datasets_Modifier.
    ''' </summary>
    Dim dsTemp As New Data.DataSet("EntiteTemp")

    ''' <summary>
    ''' Copies the current rows that match the permanent filter into a new dataset, so every edit in
    ''' this form touches the copy, not the planning dataset. It then appends one typed
    ''' SUP_DONNEE_PARAM_n column per labelled slot and regenerates the columns. It always returns
    ''' True.
    ''' </summary>
    Private Function f_Datasets_Modifier(ByRef p_ConfigEntite As claAppGestionConfigEntite) As Boolean
        Dim avXTmp As DataView
        Dim popCpt As Integer = 1

        avXTmp = New Data.DataView(_oPlanning.dsEntite.ENTITE, _strFiltrePermanent, "", DataViewRowState.CurrentRows)
        dsTemp = New Data.DataSet()
        ' ToTable creates a separate table named ENTITE. Later Select calls and Rows.Add calls in
        ' this form work on that table.
        dsTemp.Tables.Add(avXTmp.ToTable("ENTITE"))
        _dsSource = dsTemp

        For popCpt = 1 To 10
            If Not p_ConfigEntite.Enregistrement("LABEL_PARAM_" & popCpt.ToString).ToString.Trim.Length > 0 Then Continue For
            ' Example: if slots 1 and 4 have labels, SUP_DONNEE_PARAM_1 and SUP_DONNEE_PARAM_4 are
            ' added, typed by each slot's zone type.
            _dsSource.Tables("ENTITE").Columns.Add(New DataColumn("SUP_DONNEE_PARAM_" & popCpt.ToString, f_SetTypeZone(CType(p_ConfigEntite.Enregistrement("TYPE_PARAM_" & popCpt.ToString), eNumTypeZone))))
        Next

        Formulaire_Generer_ListeChamp()

        Return True
    End Function

    ''' <summary>
    ''' Raised by the search window: the local copy is rebuilt and the list refreshed.
    ''' </summary>
    Private Sub Actualise_Liste(ByRef sender As Object, ByRef e As EventArgs)
        f_Datasets_Modifier(_oclaConfigEntite)
        Me.Formulaire_Raffraichir_Liste(Nothing)
    End Sub
    ''' <summary>
    ''' Removes both handlers added in Action_Rechercher_Taches, so later search windows no longer
    ''' call into this form.
    ''' </summary>
    Private Sub Form_Recherche_Closing(ByRef sender As Object, ByRef e As EventArgs)
        RemoveHandler frmMain.DefInstance.frmRechercherTache.Actualise_Liste, AddressOf Actualise_Liste
        RemoveHandler frmMain.DefInstance.frmRechercherTache.Form_Closing, AddressOf Form_Recherche_Closing

    End Sub
#End Region
#Region " Evènements "

#End Region
    ''' <summary>
    ''' Relays the management object's prompts as message boxes owned by this form and returns the
    ''' button chosen through p_Args.Retour.
    ''' </summary>
    Private Sub _oclaGestionEntite_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaGestionEntite.Message
        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut)
    End Sub

    ''' <summary>
    ''' Shorter form of the same relay, without a default button.
    ''' </summary>
    Private Sub _oclaGestionEntite_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaGestionEntite.Message_Court
        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
    End Sub

End Class
