' Shows the planning's machine list as a grid built on frmAdvListeRoot, optionally filtered by a
' group or work-unit code, and opens the detail, operation, transition-time and calendar dialogs
' for the selected row. The constructor points the list at dsRessource and merges the unit, group
' and activity tables into it so relation columns can show labels, then calls
' Formulaire_Initialiser. Formulaire_Configurer must follow: it sets the filter, builds the
' columns and applies user rights. Column titles and visibility depend on Mode_Service and on
' parametric fields defined in the registry. Each action that may change resources sets
' _blnActualisePlanning, which callers read through Actualise_Planning once the form closes.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

''' <summary>
''' Liste des machines
''' </summary>
Public Class frmListeRessources
    Inherits frmAdvListeRoot

#Region "Propriétés privées"
    ''' <summary>
    ''' Group code the list is filtered on; empty means no group filter. The constructor sets it to
    ''' an empty string so the Trim calls below never meet Nothing.
    ''' </summary>
    Dim _strCodeGroupeRessource As String
    ''' <summary>
    ''' Unit code the list is filtered on. When both codes hold text, Formulaire_Charger_Grille
    ''' checks this one second, so it wins.
    ''' </summary>
    Dim _strCodeUniteOeuvre As String
    ''' <summary>
    ''' Shared manager used for deletion and colour changes. It is declared WithEvents so its
    ''' Message and Message_Court events are answered by the handlers at the end of the class.
    ''' </summary>
    Private WithEvents _oGestionRessource As claAppGestionRessource
    ''' <summary>
    ''' Set to True by any create, edit, duplicate, delete, colour or calendar change. It is
    ''' assigned False only in the constructor, so once True it stays True for the life of the form.
    ''' </summary>
    Dim _blnActualisePlanning As Boolean
#End Region

#Region "Propriétés publiques en lecture/ecriture"
    ''' <summary>
    ''' True when a change was made here or when the _blnChangementOrdre flag from the base list is
    ''' set, which tells the caller to redraw the planning.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning Or _blnChangementOrdre
        End Get
    End Property
#End Region

#Region "Formulaire"
    ''' <summary>
    ''' Short form that treats the code as a group code (type 0).
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByRef p_strCode As String) As Boolean
        Return Formulaire_Configurer(p_Mode, p_strCode, 0)
    End Function

    ''' <summary>
    ''' Configure le formulaire pour affichage
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByRef p_strCode As String, ByVal p_TypeCode As Integer) As Boolean
        ' Type 0 filters on the group column and type 1 on the unit column. Any other value leaves
        ' both filters as they were. A blank code stores the empty value but sets no filter column
        ' and skips the refresh, so the list stays unfiltered.
        Select Case p_TypeCode
            Case 0 'Code groupe ressource
                _strCodeGroupeRessource = p_strCode
                If _strCodeGroupeRessource.Trim.Length > 0 Then
                    _strNomColonneFiltre = "COD_GROUPE_RESSOURCE"
                    ' The refresh runs as soon as the filter column is known, before the columns
                    ' are generated below.
                    Formulaire_Raffraichir_Liste()
                End If
            Case 1 'Code unite d'oeuvre
                _strCodeUniteOeuvre = p_strCode
                If _strCodeUniteOeuvre.Trim.Length > 0 Then
                    _strNomColonneFiltre = "COD_UNITE_OEUVRE"
                    Formulaire_Raffraichir_Liste()
                End If
        End Select
        ' Rows are sorted ascending on the order value, which is shown as the '#' column.
        _strTri = "Ordre ASC"
       
        ' The column list must exist before the stored column layout is read and before the base
        ' configuration runs. A failure in generation aborts configuration with False.
        If Not Formulaire_Generer_ListeChamp() Then
            Return False
        End If

        Call f_Lecture_Colonne_Registre()

        If Not MyBase.Formulaire_Configurer(p_Mode) Then
            Return False
        End If

        ' Users without the parameter-management privilege are switched to Mode_Consultation. The
        ' edit and calendar actions below check _blnModeConsultation and then open their dialogs
        ' read-only.
        If Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GestionParametrage) Then
            Call Mode_Consultation()
        End If

        Return True
    End Function

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Sets the mapping, title, data source and registry keys. Formulaire_Initialiser is called
    ''' last, once every field it may read has been set.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        _oBag = p_oBag

        _strMapping = "Ressource"

        ' In service mode the table name is the customised label stored in the registry rather
        ' than the localised text.
        If Not _oPlanning.Mode_Service Then
            _strNomClairTable = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1541", "Machines")
        Else
            _strNomClairTable = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, eCleSysRegistre_Ressource.Libelle_Machine_1)
        End If

        ' These are provisional values. Formulaire_Generer_ListeChamp later sets the colour column
        ' to index 0 and the code column to index 2.
        _ColumnIdx_Couleur = -1
        _IdxColonneCode = 0
        _NomColonneCode = "COD_RESSOURCE"

        ' The grid's data comes from the planning's shared resource dataset, not from a copy.
        _dsSource = p_oPlanning.dsRessource

        'Injecter les info des unités d'oeuvres dans le tableau des machines
        _oPlanning.dsRessource.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE, True)
        ' Together with the unit merge above, these copy the group and activity tables into
        ' dsRessource, with preserveChanges True so pending edits there are kept. The relation
        ' columns GROUPE_RESSOURCE_RESSOURCE, UNITE_OEUVRE_RESSOURCE and ACTIVITE_RESSOURCE read
        ' their labels from these copies.
        _oPlanning.dsRessource.GROUPE_RESSOURCE.Merge(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE, True)
        _oPlanning.dsRessource.ACTIVITE.Merge(_oPlanning.dsActivite.ACTIVITE, True)

        'Recuperation du code groupe ressource
        _strCodeGroupeRessource = String.Empty
        'Recuperation du code unite d'oeuvre
        _strCodeUniteOeuvre = String.Empty

        _blnAfficheBoutonOrdre = True
        _blnGestionInactif = False
        _strMappingInactif = ""
        ' Starts False; only the actions below raise it.
        _blnActualisePlanning = False
        _strFiltre = String.Empty

        ' Registry chapter, subchapter and key under which this list's column layout is stored.
        _eChapitreSauvegarde = eChapitreSysRegistre.General
        _eSousChapitreSauvegarde = eSousChapitreSysRegistre_General.Liste_Ressource
        _eCleSauvegarde = eCleSysRegistre_Liste_Colonnes.Largeur

        ' A single manager is kept for the whole life of the form. Action_Supprimer unloads and
        ' reloads it on each call.
        _oGestionRessource = New claAppGestionRessource(_oBag, _oPlanning)

        ' Called after every field above is set, since initialisation may use any of them.
        Formulaire_Initialiser()

    End Sub

#End Region

#Region "Génération de l'interface à partir de la structure de la table"

    ''' <summary>
    ''' Starts from the column list filled by the base method, then fixes titles, widths, positions
    ''' and visibility. Fixed positions are colour 0, order 1, code 2, label 3, group code 4 and
    ''' group label 5. A running position from 6 then places the unit, activity, setup, cadence and
    ''' parametric columns. Returns False only when the base generation fails.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean

        If MyBase.Formulaire_Generer_ListeChamp Then

            'Intégrer la couleur de l'activité associée par defaut

            Dim oColonneCouleur As Colonne

            ' The colour column is moved to the first position and typed as an integer, with
            ' blnValeurVisible False so its number is not shown. _ColumnIdx_Couleur tells the base
            ' which column holds the colour.
            oColonneCouleur = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COULEURColumn.ColumnName)
            With oColonneCouleur
                .strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0000", "")
                .blnVisible = True
                .blnModifiable = False
                .typType = GetType(Integer)
                .blnValeurVisible = False
                .intWidth = 50
                _ColumnIdx_Couleur = 0
                _tabListeColonnes.Set_Ordre_Colonne(oColonneCouleur, 0)
            End With

            Dim oColonneOrdre As Colonne

            oColonneOrdre = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.ORDREColumn.ColumnName)
            With oColonneOrdre
                ' ZeroValue Empty shows a zero order as a blank cell.
                .strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2845", "#")
                .ZeroValue = eTextBoxZero.Empty
                .typType = GetType(Integer)
                .blnVisible = True
                .blnModifiable = False
                .intWidth = 30
                _tabListeColonnes.Set_Ordre_Colonne(oColonneOrdre, 1)
            End With

            Dim oColonneCodeRessource As Colonne

            ' _IdxColonneCode must match the position given to this column. The selection and
            ' reference actions read the current machine code from gri_Liste at that index.
            oColonneCodeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COD_RESSOURCEColumn.ColumnName)
            With oColonneCodeRessource
                If _oPlanning.Mode_Service Then
                    .strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, eCleSysRegistre_Ressource.Code_Machine)
                Else
                    .strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1741", "Code machine")
                End If

                .intWidth = 90
                .blnModifiable = False
                .blnAutoSize = False
                _IdxColonneCode = 2
                _tabListeColonnes.Set_Ordre_Colonne(oColonneCodeRessource, 2)
                .blnVisible = True
            End With

            Dim oColonneLibelleRessource As Colonne

            ' This is the only one of the fixed columns that auto-sizes.
            oColonneLibelleRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.LIB_RESSOURCEColumn.ColumnName)
            With oColonneLibelleRessource
                If _oPlanning.Mode_Service Then
                    .strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, eCleSysRegistre_Ressource.Libelle_Machine)
                Else
                    .strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1742", "Libellé machine")
                End If

                .intWidth = 150
                .blnModifiable = False
                .blnAutoSize = True
                _tabListeColonnes.Set_Ordre_Colonne(oColonneLibelleRessource, 3)
                .blnVisible = True
            End With

            Dim oColonneCodeGroupeRessource As Colonne

            oColonneCodeGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName)
            With oColonneCodeGroupeRessource
                .intWidth = 150

                If _oPlanning.Mode_Service Then
                    .strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, eCleSysRegistre_Ressource.Section)
                Else
                    .strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0197", "Code section")
                End If

                _tabListeColonnes.Set_Ordre_Colonne(oColonneCodeGroupeRessource, 4)
                .blnVisible = True
            End With
            Dim oColonneLibelleGroupeRessource As Colonne

            ' The raw calendar code and the SUP_LIB_* label columns are removed from the user's
            ' column choice. Their labels are shown instead through the relation columns added
            ' below; the variable is reused for every lookup despite its name.
            oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COD_CALENDRIERColumn.ColumnName)
            oColonneLibelleGroupeRessource.blnVisualisable = False

            oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.SUP_LIB_ACTIVITEColumn.ColumnName)
            oColonneLibelleGroupeRessource.blnVisualisable = False

            oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.SUP_LIB_UNITEColumn.ColumnName)
            oColonneLibelleGroupeRessource.blnVisualisable = False
            oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.SUP_LIB_GROUPEColumn.ColumnName)
            oColonneLibelleGroupeRessource.blnVisualisable = False


            ' Service mode also removes setup duration, default activity and average cadence from
            ' the choice.
            If _oPlanning.Mode_Service Then
                oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.DUREE_REGLAGEColumn.ColumnName)
                oColonneLibelleGroupeRessource.blnVisualisable = False
                oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COD_ACTIVITE_DEFAUTColumn.ColumnName)
                oColonneLibelleGroupeRessource.blnVisualisable = False
                oColonneLibelleGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.CADENCE_MOYENNEColumn.ColumnName)
                oColonneLibelleGroupeRessource.blnVisualisable = False
            End If
 

            'Ajout - Libellé groupe ressource
            Dim oColonne As Colonne

            ' The "_1" suffix gives the relation column a name distinct from the group code column
            ' it describes. It maps to SUP_LIB_GROUPE and takes its text from LIB_GROUPE_RESSOURCE
            ' through the GROUPE_RESSOURCE_RESSOURCE relation, which is why the constructor merges
            ' GROUPE_RESSOURCE into dsRessource.
            oColonne = New Colonne()
            oColonne.strNom = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & "_1"
            oColonne.strMapping = _oPlanning.dsRessource.RESSOURCE.SUP_LIB_GROUPEColumn.ColumnName
            If _oPlanning.Mode_Service Then
                oColonne.strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, eCleSysRegistre_Ressource.Libelle_Section)
            Else
                oColonne.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0198", "Libellé section")
            End If

            oColonne.intWidth = 150
            oColonne.blnAutoSize = False
            oColonne.blnColonneRelation = True
            oColonne.blnVisible = True
            oColonne.blnVisualisable = True
            oColonne.datColonneRelation = _oPlanning.dsRessource.GROUPE_RESSOURCE.LIB_GROUPE_RESSOURCEColumn
            oColonne.strNomRelation = "GROUPE_RESSOURCE_RESSOURCE"
            ' Reading Count before Add gives the new column the next free internal index; with 30
            ' columns already listed it gets intOrdre 30. Set_Ordre_Colonne then moves its display
            ' position to 5.
            oColonne.intOrdre = _tabListeColonnes.Count()
            _tabListeColonnes.Add(oColonne)
            _tabListeColonnes.Set_Ordre_Colonne(oColonne, 5)

            'GESTION - Unités d'oeuvre ----------------------------------------------------------
            Dim oColonneOrdreAffichage As Integer = 6

            'Visibilite du code unité d'oeuvre
            oColonneCodeGroupeRessource = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COD_UNITE_OEUVREColumn.ColumnName)
            oColonneCodeGroupeRessource.intWidth = 120
            oColonneCodeGroupeRessource.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1752", "Code unité d'œuvre")
            ' In service mode the unit code is hidden, the form is narrowed by 270 pixels and the
            ' counter stays at 6. Otherwise the code takes position 6 and the counter moves to 7.
            If _oPlanning.Mode_Service Then
                oColonneCodeGroupeRessource.blnVisible = False
                oColonneCodeGroupeRessource.blnVisualisable = False
                Me.Width -= 270
            Else
                oColonneCodeGroupeRessource.blnVisible = True
                _tabListeColonnes.Set_Ordre_Colonne(oColonneCodeGroupeRessource, oColonneOrdreAffichage)
                oColonneOrdreAffichage += 1
            End If

            ' Outside service mode, five more columns follow: unit label 7, default activity code
            ' 8, activity label 9, setup duration 10 and cadence 11. This leaves the counter at
            ' 12, and the last four start hidden but can still be chosen by the user.
            If Not _oPlanning.Mode_Service Then
                'Visibilite du libellé unité d'oeuvre
                oColonne = New Colonne()
                oColonne.strNom = _oPlanning.dsRessource.RESSOURCE.COD_UNITE_OEUVREColumn.ColumnName & "_1"
                oColonne.strMapping = _oPlanning.dsRessource.RESSOURCE.SUP_LIB_UNITEColumn.ColumnName
                oColonne.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1753", "Libellé unité d'œuvre")
                oColonne.intWidth = 150
                oColonne.blnAutoSize = False
                oColonne.blnColonneRelation = True
                oColonne.blnVisible = True
                oColonne.blnVisualisable = True
                oColonne.datColonneRelation = _oPlanning.dsRessource.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn
                oColonne.strNomRelation = "UNITE_OEUVRE_RESSOURCE"
                oColonne.intOrdre = _tabListeColonnes.Count()
                _tabListeColonnes.Add(oColonne)
                _tabListeColonnes.Set_Ordre_Colonne(oColonne, oColonneOrdreAffichage)
                oColonneOrdreAffichage += 1

                'Code activite defaut
                Dim oColonneActiviteRess As Colonne
                oColonneActiviteRess = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.COD_ACTIVITE_DEFAUTColumn.ColumnName)
                oColonneActiviteRess.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2283", "Code opération défaut")
                oColonneActiviteRess.intWidth = 150
                oColonneActiviteRess.blnAutoSize = False
                oColonneActiviteRess.blnColonneRelation = False
                oColonneActiviteRess.blnVisible = False
                oColonneActiviteRess.blnVisualisable = True
                _tabListeColonnes.Set_Ordre_Colonne(oColonneActiviteRess, oColonneOrdreAffichage)
                oColonneOrdreAffichage += 1

                'Libellé activite defaut
                oColonne = New Colonne()
                ' The "_2" suffix keeps this relation column's name distinct from the activity
                ' code column it describes.
                oColonne.strNom = _oPlanning.dsRessource.RESSOURCE.COD_ACTIVITE_DEFAUTColumn.ColumnName & "_2"
                oColonne.strMapping = _oPlanning.dsRessource.RESSOURCE.SUP_LIB_ACTIVITEColumn.ColumnName
                oColonne.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2284", "Libéllé opération défaut")
                oColonne.intWidth = 150
                oColonne.blnAutoSize = False
                oColonne.blnColonneRelation = True
                oColonne.blnVisible = False
                oColonne.blnVisualisable = True
                oColonne.datColonneRelation = _oPlanning.dsRessource.ACTIVITE.LIB_ACTIVITEColumn
                oColonne.strNomRelation = "ACTIVITE_RESSOURCE"
                oColonne.intOrdre = _tabListeColonnes.Count()
                _tabListeColonnes.Add(oColonne)
                _tabListeColonnes.Set_Ordre_Colonne(oColonne, oColonneOrdreAffichage)
                oColonneOrdreAffichage += 1

                'Modification du titre de la durée réglage
                oColonneActiviteRess = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.DUREE_REGLAGEColumn.ColumnName)
                oColonneActiviteRess.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2285", "Durée réglage défaut")
                oColonneActiviteRess.intWidth = 150
                oColonneActiviteRess.blnAutoSize = False
                oColonneActiviteRess.blnColonneRelation = False
                oColonneActiviteRess.blnVisible = False
                oColonneActiviteRess.blnVisualisable = True
                ' Typed as TimeSpan so the grid handles the setup value as a duration.
                oColonneActiviteRess.typType = GetType(TimeSpan)
                _tabListeColonnes.Set_Ordre_Colonne(oColonneActiviteRess, oColonneOrdreAffichage)
                oColonneOrdreAffichage += 1


                'Cadence
                oColonneActiviteRess = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.CADENCE_MOYENNEColumn.ColumnName)
                oColonneActiviteRess.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1779", "Cadence moyenne")
                oColonneActiviteRess.intWidth = 150
                oColonneActiviteRess.blnAutoSize = False
                oColonneActiviteRess.blnColonneRelation = False
                oColonneActiviteRess.blnVisible = False
                oColonneActiviteRess.blnVisualisable = True
                _tabListeColonnes.Set_Ordre_Colonne(oColonneActiviteRess, oColonneOrdreAffichage)
                oColonneOrdreAffichage += 1

            End If

            'GESTION DES DONNEES PARAMETRABLES ---------------------------------------------------------
            Dim oColonneDonneeParam As Colonne
            ' Registry keys for the ten parametric fields are derived from these bases: the title
            ' at IdxCol0 + n - 1, and type and format at IdxCol3 + n - 1. Field 3, for example,
            ' reads key 8 for its title and key 18 for its type.
            Dim IdxCol0 As Integer = 6
            Dim IdxCol3 As Integer = 16
            For intCpt As Integer = 1 To 10

                'Colonne données paramétrable
                oColonneDonneeParam = _tabListeColonnes.Find("DONNEE_PARAM_" & intCpt)
                ' The raw DONNEE_PARAM_n column is always hidden; only its SUP_DONNEE_PARAM_n
                ' companion may be shown.
                oColonneDonneeParam.blnVisualisable = False
                oColonneDonneeParam.blnVisible = False

                'Colonne libellé données paramétrable
                oColonneDonneeParam = _tabListeColonnes.Find("SUP_DONNEE_PARAM_" & intCpt)
                ' When no companion column exists, the field is skipped.
                If Not oColonneDonneeParam Is Nothing Then
                    oColonneDonneeParam.strTitre = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, CType(IdxCol0 + intCpt - 1, eCleSysRegistre_Ressource))
                    ' An empty registry title marks the field as unused and removes it from the
                    ' choice. A non-empty one makes an editable column 100 wide at the next
                    ' position; with titles only on fields 1 and 4 outside service mode, they land
                    ' at 12 and 13.
                    If oColonneDonneeParam.strTitre.Trim.Length > 0 Then
                        oColonneDonneeParam.blnVisible = True
                        oColonneDonneeParam.blnAutoSize = False
                        oColonneDonneeParam.blnModifiable = True
                        oColonneDonneeParam.blnVisualisable = True
                        oColonneDonneeParam.intWidth = 100
                        ' Type and display format are both derived from the same registry value
                        ' for the field, through f_SetTypeZone and f_SetFormatZone.
                        oColonneDonneeParam.typType = f_SetTypeZone(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, CType(IdxCol3 + intCpt - 1, eCleSysRegistre_Ressource)))
                        oColonneDonneeParam.ZeroValue = eTextBoxZero.Empty
                        oColonneDonneeParam.StringFormat = f_SetFormatZone(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, CType(IdxCol3 + intCpt - 1, eCleSysRegistre_Ressource)))
                        _tabListeColonnes.Set_Ordre_Colonne(oColonneDonneeParam, oColonneOrdreAffichage)
                        oColonneOrdreAffichage += 1
                    Else
                        oColonneDonneeParam.blnVisualisable = False
                    End If
                End If

            Next

            ' The memo column is never offered in the list.
            oColonneDonneeParam = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.MEMO_RESSOURCEColumn.ColumnName)
            oColonneDonneeParam.blnVisualisable = False

        Else
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Chargement de la liste"
    ''' <summary>
    ''' Charge la liste
    ''' </summary>
    Public Overrides Function Formulaire_Charger_Grille(Optional ByVal p_blnRefresh As Boolean = True) As Boolean
        ' The filter is rebuilt on every load from the current codes and is paired with
        ' _strNomColonneFiltre set in Formulaire_Configurer. When both codes hold text, the unit
        ' code replaces the group code.
        _strFiltre = String.Empty
        'Filtre sur la ressource
        If _strCodeGroupeRessource.Trim.Length > 0 Then
            _strFiltre = _strCodeGroupeRessource
        End If
        If _strCodeUniteOeuvre.Trim.Length > 0 Then
            _strFiltre = _strCodeUniteOeuvre
        End If
        ' Chargement de la grille.
        Return MyBase.Formulaire_Charger_Grille(p_blnRefresh)

    End Function
#End Region

#Region "Mots-clefs"

    ''' <summary>
    ''' Localisation des messages
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        ' Base localisation runs first, then the form title is set. In service mode the registry
        ' label is passed as the %1 argument.
        MyBase.Formulaire_Localiser()

        If Not _oPlanning.Mode_Service Then
            Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2235", "Liste des machines")
        Else
            Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2270", "Liste des ressources '%1' ", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Personnalisation_Service, eCleSysRegistre_Ressource.Libelle_Machine_1))
        End If

    End Sub

#End Region

#Region "Menu"
    ''' <summary>
    ''' Adds no action entries and reports success.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_Action() As Boolean
        Return True
    End Function
#End Region

#Region "Liste des références"

    ''' <summary>
    ''' The operations reference exists only outside service mode, and transition times additionally
    ''' need Mode_Temps_Transition; the calendar is added in both modes. Grille_Selection_Change
    ''' finds the operations button by the same localised text, so the two texts must stay
    ''' identical.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_Reference() As Boolean

        If Not _oPlanning.Mode_Service Then
            Call Formulaire_Ajoute_Reference(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2286", "Opérations associées"), My.Resources.Images.Box_Yellow16, AddressOf Action_ref_Operation)

            If _oPlanning.SysRegistre.Mode_Temps_Transition Then
                Call Formulaire_Ajoute_Reference(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2287", "Temps de transition"), My.Resources.Images.temps_transition16, AddressOf Action_ref_Transition)
            End If
        End If

        Call Formulaire_Ajoute_Reference(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0810", "Calendrier"), My.Resources.Images.cal_calendrier16, AddressOf Action_ref_Calendrier)

        Return True

    End Function
#End Region

#Region "Detail des ressources: création, modification"

    ''' <summary>
    ''' Action lance la fenetre du détail de la ressource en modification
    ''' </summary>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)

        Dim m_oFrm As New frmDetailRessource(_oBag, _oPlanning, Me, New claPaletteDP)
        ' Consultation takes priority, so a read-only list opens the detail in consultation even
        ' when p_Dupliquer is True.
        If _blnModeConsultation Then
            'Mode consultation
            m_oFrm.Formulaire_Configurer(eModeSaisie.Consultation, p_Code)
        Else
            If p_Dupliquer Then
                'Mode duplication
                m_oFrm.Formulaire_Configurer(eModeSaisie.Duplication, p_Code)
            Else
                'Mode modification
                m_oFrm.Formulaire_Configurer(eModeSaisie.Modification, p_Code)
            End If
        End If

        ' The IsDisposed check skips showing a detail form that already closed during
        ' configuration. Any OK marks the entry as saved, but the planning is flagged only when
        ' data changed or a copy was made.
        If Not m_oFrm.IsDisposed AndAlso m_oFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If m_oFrm.Donnees_Modifiees Or p_Dupliquer Then
                _blnActualisePlanning = True
            End If

            _SaisieEnregistree = True
        End If

        m_oFrm.Dispose()
        m_oFrm = Nothing
    End Sub

    ''' <summary>
    ''' Action lance la fenetre du détail de la ressource en création
    ''' </summary>
    Protected Overrides Sub Action_Nouveau()
        Dim m_oFrm As New frmDetailRessource(_oBag, _oPlanning, Me, New claPaletteDP)
        ' When the list is filtered by group, the new machine is forced into that group. A unit
        ' filter is not passed on.
        If _strCodeGroupeRessource.Trim.Length > 0 Then
            m_oFrm.Cod_Groupe_Ressource_Force = _strCodeGroupeRessource
        End If
        m_oFrm.Formulaire_Configurer(eModeSaisie.Creation, "")
        If Not m_oFrm.IsDisposed AndAlso m_oFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _SaisieEnregistree = True
            _blnActualisePlanning = True
        End If
        m_oFrm.Dispose()
        m_oFrm = Nothing
    End Sub

#End Region

#Region "Suppression des enregistrements"

    ''' <summary>
    ''' Suppression des enregistrements
    ''' </summary>
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)

        ' Any record still loaded is released first. The manager is made writable only for the
        ' delete and is put back to read-only whatever the outcome.
        _oGestionRessource.Decharger()

        _oGestionRessource.Lecture_Seule = False

        ' Valider runs before Supprimer on the loaded record, and the three flags are set only
        ' when the delete succeeds. Questions the manager raises during these calls arrive through
        ' the event handlers below.
        If _oGestionRessource.Charger(p_Code) Then
            _oGestionRessource.Valider()
            If _oGestionRessource.Supprimer() Then
                _SaisieEnregistree = True
                _blnActualisePlanning = True
                _blnSuppression = True
            End If
        End If

        _oGestionRessource.Lecture_Seule = True
    End Sub

#End Region

#Region "Fonctions liées à la gestion des couleurs de la table"


    ''' <summary>
    ''' Delegates the colour change to the manager. A failure shows an error box and leaves the
    ''' planning flag untouched; a success asks for a planning refresh.
    ''' </summary>
    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As eTypeActionCouleur)

        If Not _oGestionRessource.Action_Gestion_Couleur(eTypeActionCouleur) Then
            Dim strMessage As String
            Dim strTitre As String

            'Message : "Une erreur est survenue lors de la modification des couleurs"
            strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            'Titre : "Problème interne"
            strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2254", "Problème interne")
            MessageBox.Show(Me, strMessage, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            _blnActualisePlanning = True
        End If

    End Sub

#End Region

#Region "Recherche dans le planning"
    ''' <summary>
    ''' Asks the main form to search planning tasks whose "COD"/"RESSOURCE" data matches the code in
    ''' the current row.
    ''' </summary>
    Protected Overrides Sub Action_Rechercher_Taches()
        Dim oData As New claZoneDonnee("COD", "RESSOURCE")
        Dim strCodeRessource As String
        strCodeRessource = Grille_Get_Code_Courant()
        frmMain.DefInstance.Action_Rechercher_Taches(oData, strCodeRessource)
    End Sub
#End Region

#Region "Navigation ajax : Formulaire associés"

    ''' <summary>
    ''' After the base handling, enables the operations reference button when a row is current and
    ''' disables it otherwise.
    ''' </summary>
    Protected Overrides Sub Grille_Selection_Change()
        Dim oBouton As ToolStripItem = Nothing
        Dim blnTrouve As Boolean = False
        Dim strCode As String

        MyBase.Grille_Selection_Change()

        ' A negative Ligne_Courante is treated as no row selected.
        If Ligne_Courante() >= 0 Then
            strCode = gri_Liste.Item(Ligne_Courante(), _IdxColonneCode)

            ' The button is found by its localised text. If no item matches, blnTrouve stays
            ' False, so no button is changed even though oBouton is left on the last item.
            For Each oBouton In ts_bar_Liste.Items
                If oBouton.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2286", "Opérations associées") Then
                    blnTrouve = True
                    Exit For
                End If
            Next
            If blnTrouve AndAlso Not oBouton Is Nothing Then
                oBouton.Enabled = True
            End If

        Else
            For Each oBouton In ts_bar_Liste.Items
                If oBouton.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2286", "Opérations associées") Then
                    blnTrouve = True
                    Exit For
                End If
            Next
            If blnTrouve Then
                oBouton.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the transition-time dialog for the machine in the current row and disposes it on
    ''' close; nothing happens without a current row.
    ''' </summary>
    Public Sub Action_ref_Transition()
        Dim strCodeMachine As String
        Dim oFrm As frmTempsTransition

        If Ligne_Courante() >= 0 Then
            strCodeMachine = gri_Liste.Item(Ligne_Courante(), _IdxColonneCode)

            oFrm = New frmTempsTransition(_oBag, _oPlanning)
            oFrm.Formulaire_Configurer(strCodeMachine)
            oFrm.ShowDialog(Me)
            oFrm.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Opens the operations list filtered on the current machine, then reloads the unit and
    ''' activity-resource tables changed by that dialog.
    ''' </summary>
    Public Sub Action_ref_Operation()
        Dim oFrmActivites As frmListeOperations
        Dim intLigneCourante As Integer
        ' A separate manager instance is used here; it is not wired to the message handlers and is
        ' unloaded after the check.
        Dim oAppGestionRessource As New claAppGestionRessource(_oBag, _oPlanning)
        Dim strCodeRessource As String

        intLigneCourante = Ligne_Courante()

        If intLigneCourante > -1 Then
            strCodeRessource = gri_Liste.Item(intLigneCourante, _IdxColonneCode)

            ' A blank code does nothing. Operations can be attached only to a machine whose record
            ' loads and has a unit code; otherwise a warning explains this.
            If Not strCodeRessource.Trim.Length = 0 Then
                'verification si la ressource a une unité d'oeuvre
                If oAppGestionRessource.Charger(strCodeRessource) AndAlso Not oAppGestionRessource.Enregistrement.COD_UNITE_OEUVRE.Trim.Length = 0 Then
                    'Affichage des opérations associés
                    oFrmActivites = New frmListeOperations(_oBag, _oPlanning)
                    ' The operations list is opened in this list's own _ModeSaisie, so a read-only
                    ' list stays read-only there.
                    oFrmActivites.Filtre_Machine = gri_Liste.Item(intLigneCourante, _IdxColonneCode)
                    oFrmActivites.Formulaire_Configurer(_ModeSaisie, "")

                    oFrmActivites.ShowDialog(Me)

                    'Mise à jour de la ressource
                    _oPlanning.dsRessource.UNITE_OEUVRE.Clear()
                    ' After the dialog, dsRessource.UNITE_OEUVRE is emptied and refilled from a
                    ' copy of dsUniteOeuvre, and dsActivite.ACTIVITE_RESSOURCE from
                    ' dsActiviteRessource. This way, edits made in the operations dialog reach the
                    ' tables this list uses.
                    _oPlanning.dsRessource.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Copy)

                    _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
                    _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy)

                    oFrmActivites.Dispose()
                Else
                    MessageBox.Show(_oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2290", "Seules les machines dotées d'une unité d'œuvre peuvent être associées à une opération."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                oAppGestionRessource.Decharger()
            End If
        End If

        oFrmActivites = Nothing

    End Sub

    ''' <summary>
    ''' Opens the calendar named by the current machine's COD_CALENDRIER. Nothing happens without a
    ''' current row, and the dialog is disposed even when the record fails to load.
    ''' </summary>
    Public Sub Action_ref_Calendrier()
        Dim oFrm As frmCalendrierUnique
        Dim oAppGestionRessource As claAppGestionRessource
        Dim strCodeMachine As String


        If Ligne_Courante() >= 0 Then
            oFrm = New frmCalendrierUnique(_oBag, _oPlanning)
            strCodeMachine = gri_Liste.Item(Ligne_Courante(), _IdxColonneCode)

            oAppGestionRessource = New claAppGestionRessource(_oBag, _oPlanning)
            If oAppGestionRessource.Charger(strCodeMachine) Then
                Dim blnCreationPossible As Boolean = Not _blnModeConsultation
                Dim i As Integer
                ' i is 0 for a user who has neither the Cabinet access level nor the
                ' calendar-management role, and 1 otherwise.
                If Not _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Cabinet) AndAlso Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GestionCalendrier) Then
                    i = 0
                Else
                    i = 1
                End If

                ' Boolean And Integer is evaluated as integers, with True as -1. True And 1 gives
                ' 1 and opens the calendar in modification; False And 1 or True And 0 give 0 and
                ' open it in consultation.
                If blnCreationPossible And i Then
                    oFrm.Formulaire_Configurer(eModeSaisie.Modification, oAppGestionRessource.Enregistrement.COD_CALENDRIER, Nothing)
                Else
                    oFrm.Formulaire_Configurer(eModeSaisie.Consultation, oAppGestionRessource.Enregistrement.COD_CALENDRIER, Nothing)
                End If
                oFrm.ShowDialog(Me)
                ' The Or keeps an earlier True from other actions when the calendar dialog reports
                ' no change.
                _blnActualisePlanning = _blnActualisePlanning Or oFrm.Actualise_Planning
            End If
            oFrm.Dispose()
        End If

        oFrm = Nothing

    End Sub

#End Region

#Region "Gestion des événements"

    ''' <summary>
    ''' Shows the manager's message as a modal box owned by this form. The clicked button goes back
    ''' through p_Args.Retour, so the manager can act on the user's answer.
    ''' </summary>
    Private Sub _oGestionRessource_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oGestionRessource.Message

        Dim oRes As System.Windows.Forms.DialogResult

        oRes = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)

        p_Args.Retour = oRes

    End Sub

    ''' <summary>
    ''' A shorter variant with no default button or options; the answer is returned the same way.
    ''' </summary>
    Private Sub _oGestionRessource_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oGestionRessource.Message_Court

        Dim oRes As System.Windows.Forms.DialogResult

        oRes = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)

        p_Args.Retour = oRes

    End Sub

#End Region

End Class
