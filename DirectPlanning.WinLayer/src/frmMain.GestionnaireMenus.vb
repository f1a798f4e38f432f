' Builds and refreshes the main form's ribbon from the state of the open planning: which data and
' configuration buttons show or are enabled, and what several drop-down lists contain.
' Configuration_Menu_Charger reloads the lists once a planning is open by relabelling the resource
' buttons and then calling each loader in turn. The quick-criteria combo, the edition
' selection-extension list and the Gantt form's pop-up are all filled by AjoutDansListe. It walks
' every eCleCriteresRapides value, reads that value's attributes through claEnumAcces, filters it
' and passes each kept entry to CreationBoutonList, which creates the item and wires its click
' handler. Each list is rebuilt from scratch: old handlers are detached and the list is cleared
' before new items are added.
Imports System.Drawing.Printing
Imports System.Reflection
Imports CalreVo.ClaComportementVisuel
Imports CalreVo.Kernel
Imports CalreVo.ClaMsgBox
Imports DirectPlanning.AppServer
Imports ToolsCS.ClaFac


Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region "Gestionnaire des menus"

#Region "Onglet Accueil"

    ''' <summary>
    ''' Data-tab panels are enabled only while a planning is open, and buttons inside them are shown
    ''' or hidden by planning type, service mode, entry mode and the user's role.
    ''' </summary>
    Public Sub Configuration_Menu_Donnees()
        rpl_Calendrier.Enabled = Planning_Ouvert
        rpl_Donnees_Principales.Enabled = Planning_Ouvert
        rpl_Donnees_Entites.Enabled = Planning_Ouvert
        ' This first value only lasts when no planning is open; otherwise the tools branch below
        ' sets the panel's visibility again.
        rpl_Donnees_Outils.Visible = Not Planning_Consultation

        If Planning_Ouvert Then

            Dim bln_Utilisateur_Expert As Boolean = _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert)

            rbtDonnees_UniteOeuvres.Visible = Not _oPlanning.Mode_Service
            rbtDonnees_Operations.Visible = Not _oPlanning.Mode_Service

            rbtDonnees_Technique.Visible = (_oPlanning.Type_Planning = eTypePlanning.Technique)
            ' Uses non-short-circuit And, so the registry flag is read even in service mode; the
            ' button shows only when both conditions hold.
            rbtDonnees_Transition.Visible = Not _oPlanning.Mode_Service And _oPlanning.SysRegistre.Mode_Temps_Transition

            ' A Technique planning takes its labels from the localized resources, with the given
            ' default texts as fallback. Any other type uses the resource and group codes stored
            ' in the registry under Général / Planning.
            If _oPlanning.Type_Planning = eTypePlanning.Technique Then
                rbtDonnees_Ressources.Set_Localisation(_oBag.Local.GetText(My.Resources.ID_RES, "_#1541", "Machines"), False)
                rbtDonnees_GroupeRessource.Set_Localisation(_oBag.Local.GetText(My.Resources.ID_RES, "_#1726", "Sections"), False)
            Else
                rbtDonnees_Ressources.Set_Localisation(CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Ressource_Code)), False)
                rbtDonnees_GroupeRessource.Set_Localisation(CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Groupe_ressource_Code)), False)
            End If

            If _oPlanning.Type_Planning = eTypePlanning.Technique Then
                rbtDonnees_Compatible.Visible = True
                ' Select with an empty filter and CurrentRows counts only rows that are not
                ' deleted. Example: 3 activities and 0 resources disables the button, and it needs
                ' at least one row in each table.
                rbtDonnees_Compatible.Enabled = (CType(_oPlanning.dsActivite.ACTIVITE, DataTable).Select("", "", DataViewRowState.CurrentRows).Length > 0 AndAlso CType(_oPlanning.dsRessource.RESSOURCE, DataTable).Select("", "", DataViewRowState.CurrentRows).Length > 0)
            Else
                rbtDonnees_Compatible.Visible = False
            End If

            'Outils
            If (_oPlanning.ModeSaisie = eModeSaisie.Frequentille OrElse (Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Personnalisations))) Then
                ' In Frequentille entry mode, or when the user lacks the Personnalisations role,
                ' the four calendar tool items and the whole tools panel are hidden.
                rbtCalendriers_JF.Visible = False
                rbsDonness_JF.Visible = False
                rbtCalendriers_Lots.Visible = False
                rbtCalendriers_Sep.Visible = False
                rpl_Donnees_Outils.Visible = False
            Else
                rbtCalendriers_JF.Visible = True
                rbsDonness_JF.Visible = True
                rbtCalendriers_Lots.Visible = True
                rbtCalendriers_Sep.Visible = True
                ' Shown case: the panel falls back to the same consultation rule applied at the
                ' top of the method.
                rpl_Donnees_Outils.Visible = Not Planning_Consultation
            End If

        Else
            ' With no planning only these two are hidden outright; the other buttons keep their
            ' last state inside panels disabled above.
            rbtDonnees_Transition.Visible = False
            rbtDonnees_Compatible.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The tab needs an open planning, neither consultation nor restricted mode, and either Expert
    ''' access or the Personnalisations role; the technique button adds a Technique planning type.
    ''' </summary>
    Public Sub Configuration_Menu_Configuration()
        Dim bln_User As Boolean = False

        ' bln_User stays False with no planning. The AndAlso chain then stops at Planning_Ouvert,
        ' so Utilisateur_Courant is never read on a null planning.
        If Planning_Ouvert Then
            bln_User = _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert)
        End If

        'Menu Configuration 
        rtb_Configuration.Visible = (Planning_Ouvert AndAlso Not (Planning_Consultation OrElse Planning_Restreint) AndAlso (bln_User Or _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Personnalisations)))
        rbtConfiguration_Technique.Visible = (Planning_Ouvert AndAlso _oPlanning.Type_Planning = eTypePlanning.Technique AndAlso Not (Planning_Consultation OrElse Planning_Restreint) AndAlso (bln_User Or _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Personnalisations)))
    End Sub

    ''' <summary>
    ''' Does nothing when no planning is open, so the lists keep whatever they held before.
    ''' </summary>
    Public Sub Configuration_Menu_Charger()
        ' Here the labels depend on Mode_Service, while Configuration_Menu_Donnees chooses them by
        ' Type_Planning, so the method that runs last sets the text.
        If Planning_Ouvert Then
            If Not _oPlanning.Mode_Service Then
                rbtDonnees_Ressources.Set_Localisation(_oBag.Local.GetText(My.Resources.ID_RES, "_#1541", "Machines"), False)
            Else
                rbtDonnees_Ressources.Set_Localisation(CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Ressource_Code)), False)
            End If
            If Not _oPlanning.Mode_Service Then
                rbtDonnees_GroupeRessource.Set_Localisation(_oBag.Local.GetText(My.Resources.ID_RES, "_#1726", "Sections"), False)
            Else
                rbtDonnees_GroupeRessource.Set_Localisation(CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Groupe_ressource_Code)), False)
            End If

            'Menu Edition
            Configuration_Menu_Charger_Affichages()

            'Marqueurs dans la combo des marqueurs 
            Configuration_Menu_Charger_ListesParametrables()
            Configuration_Menu_Charger_Couleurs()

            'Critères rapides
            Configuration_Menu_Charger_Criteres_Rapides()

            'Entités
            Configuration_Menu_Charger_Entites()

            'Technique
            Configuration_Menu_Charger_Elements_Techniques()

            'Affichage menu marqueur
            Configuration_Menu_Charger_Marqueurs()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the display-mode combo from the modes the current user may use, then selects the
    ''' Gantt form's active mode or the user's default mode.
    ''' </summary>
    Public Sub Configuration_Menu_Charger_Affichages()
        Dim dtvAffichage As New DataView
        Dim drwMA As dsModeAffichage0.MODE_AFFICHAGERow
        Dim btn As RibbonButton

        ' The availability flag is cleared first and set again only at the very end, so every
        ' early exit leaves it False.
        _cbo_Xgantt_Affichage_Disponible = False
        _tab_cbo_Xgantt_Affichage.Clear()

        If Not Planning_Ouvert Then
            Exit Sub
        End If

        ' _blnTraitementEnCours is True while the combo is being emptied and filled. Each exit
        ' path resets it, including both early returns below.
        _blnTraitementEnCours = True

        rcbAffichage_Affichage.Selected_Value = String.Empty
        rcbAffichage_Affichage.TextBoxText = String.Empty
        rcbAffichage_Affichage.DropDownItems.Clear()

        If _oPlanning.Utilisateur_Courant Is Nothing Then
            _blnTraitementEnCours = False
            Exit Sub
        End If

        ' An empty authorized list leaves the combo empty with nothing selected.
        If _oPlanning.Utilisateur_Courant.GetListeModeAffichageAuthorises.Length = 0 Then
            _blnTraitementEnCours = False
            Exit Sub
        End If

        For Each drwMA In _oPlanning.Utilisateur_Courant.GetListeModeAffichageAuthorises
            btn = New RibbonButton(drwMA.LIB_MODE_AFFICHAGE)
            ' Value holds the mode ID as text; that is the key Selected_Value matches further
            ' down.
            btn.Value = CStr(drwMA.ID_MODE_AFFICHAGE)
            btn.Style = RibbonButtonStyle.CheckButtonOnLeft
            rcbAffichage_Affichage.DropDownItems.Add(btn)
        Next

        ' The busy flag is cleared before the selection is set, so that assignment is not made
        ' under the flag.
        _blnTraitementEnCours = False
        If Not _frmGantt Is Nothing Then
            ' With no active display record on the Gantt form, the user's default mode ID is used.
            ' With no Gantt form at all, nothing is selected.
            If _frmGantt.FormStatus.AffichageActif.Enregistrement Is Nothing Then
                rcbAffichage_Affichage.Selected_Value = CStr(_oPlanning.Utilisateur_Courant.ClasseGestion.Enregistrement.ID_MODE_AFFICHAGE_DEFAUT)
            Else
                rcbAffichage_Affichage.Selected_Value = CStr(_frmGantt.FormStatus.AffichageActif.Enregistrement.ID_MODE_AFFICHAGE)
            End If
        End If
        _cbo_Xgantt_Affichage_Disponible = True
    End Sub

    ''' <summary>
    ''' Every item in this list shares rbtListeParam_Click and is told apart by Value: "recherche",
    ''' "config", or a parametrable list ID as text.
    ''' </summary>
    Public Sub Configuration_Menu_Charger_ListesParametrables()
        Dim btn As RibbonButton
        Dim drwLP() As dsListeParametrable0.LISTE_PARAMETRABLERow
        Dim drwLPUnique As dsListeParametrable0.LISTE_PARAMETRABLERow
        Dim rbtChild As RibbonItem

        ' Handlers are detached before the clear; unlike AjoutDansListe, old items and images are
        ' not disposed here.
        For Each rbtChild In rbtAccueil_Recherche_Liste.DropDownItems
            If TypeOf rbtChild Is RibbonButton Then
                RemoveHandler rbtChild.Click, AddressOf rbtListeParam_Click
            End If
        Next
        rbtAccueil_Recherche_Liste.DropDownItems.Clear()

        If Not Planning_Ouvert Then Exit Sub

        btn = New RibbonButton()
        btn.Value = "recherche"
        btn.Style = RibbonButtonStyle.Button
        btn.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2110", "Recherche")
        btn.SmallImage = My.Resources.Images.edit_rechercher16
        AddHandler btn.Click, AddressOf rbtListeParam_Click
        rbtAccueil_Recherche_Liste.DropDownItems.Add(btn)

        drwLP = _oPlanning.Utilisateur_Courant.GetListeListeParamAutorisees
        ' An empty array has an upper bound of -1, so the separator and list buttons are added
        ' only when at least one list is authorized.
        If drwLP.GetUpperBound(0) > -1 Then
            rbtAccueil_Recherche_Liste.DropDownItems.Add(New RibbonSeparator)
            For Each drwLPUnique In drwLP
                btn = New RibbonButton()
                btn.Value = CStr(drwLPUnique.ID_LISTE_PARAMETRABLE)
                btn.MinSizeMode = RibbonElementSizeMode.Large
                btn.Style = RibbonButtonStyle.Button
                btn.Text = drwLPUnique.LIB_LISTE_PARAMETRABLE
                AddHandler btn.Click, AddressOf rbtListeParam_Click
                rbtAccueil_Recherche_Liste.DropDownItems.Add(btn)
            Next
        End If

        ' The configuration entry needs neither consultation nor restricted mode, plus Expert
        ' access or the Listes_paramétrables role.
        If Not (Planning_Consultation OrElse Planning_Restreint) Then
            If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Listes_paramétrables) Then
                rbtAccueil_Recherche_Liste.DropDownItems.Add(New RibbonSeparator)
                btn = New RibbonButton()
                btn.Value = "config"
                btn.MinSizeMode = RibbonElementSizeMode.Large
                btn.Style = RibbonButtonStyle.Button
                btn.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2111", "Configurer les listes paramétrables")
                btn.SmallImage = My.Resources.Images.liste16
                AddHandler btn.Click, AddressOf rbtListeParam_Click
                rbtAccueil_Recherche_Liste.DropDownItems.Add(btn)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The edition list is always refilled, and the Gantt pop-up only when the Gantt form exists.
    ''' </summary>
    Public Sub Configuration_Menu_Charger_Selection()
        AjoutDansListe(eTypeChargementListe.Edition)
        If Not IsNothing(_frmGantt) Then
            AjoutDansListe(eTypeChargementListe.Gantt)
        End If
    End Sub


    ''' <summary>
    ''' After the rebuild, the saved Contexte preference is restored. When it is empty or matches no
    ''' item, it falls back to Aucun_critere. The click handler is then called directly with the
    ''' selected item and Nothing as event args, which applies the context.
    ''' </summary>
    Public Sub Configuration_Menu_Charger_Criteres_Rapides()
        AjoutDansListe(eTypeChargementListe.Criteres_Rapides)
        rbcAccueil_Contexte.Selected_Value = CStr(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Applications_Diverses, eSousChapitreSysRegistreUtilisateur.Contexte, eCleSysRegistreUtilisateur_Preferences.Contexte))
        ' Uses Or, so both tests run even when the saved value is empty.
        If rbcAccueil_Contexte.Selected_Value = "" Or rbcAccueil_Contexte.DropDownItems.Contains(rbcAccueil_Contexte.Selected_Item) = False Then
            rbcAccueil_Contexte.Selected_Value = eCleCriteresRapides.Aucun_critere
        End If
        rbtContexte_Click(rbcAccueil_Contexte.Selected_Item, Nothing)
    End Sub

    ''' <summary>
    ''' Produces one list, chosen by p_type, from the eCleCriteresRapides enum; the attributes on
    ''' each enum value decide whether an item is made, its text, its image and its data source.
    ''' </summary>
    Private Sub AjoutDansListe(ByVal p_type As eTypeChargementListe)
        Dim cle_critere As System.Enum = Nothing
        Dim str_Ressource_ As String
        Dim l_type_l_uo As Type

        Dim type_critere As eTypesCriteresRapides
        Dim str_Libelle_Critere, str_localisation, str_Table, str_Champs As String
        Dim type_Gestion As Type
        Dim str_Image As String
        Dim int_NumeroDataSelect As Integer
        Dim cle_critere_rapide As eCleCriteresRapides
        str_Table = String.Empty
        str_Champs = String.Empty
        l_type_l_uo = Nothing
        Dim cboItem As System.Windows.Forms.RibbonItem
        Dim chbItem As System.Windows.Forms.RibbonItem
        Dim tsmItem As System.Windows.Forms.ToolStripMenuItem

        Dim btn As System.Windows.Forms.RibbonButton
        Dim int_i As Integer
        Dim tcdm As IEnumerator

        ' Click handlers are removed before the lists are cleared, so a cleared item no longer
        ' calls the form. Ribbon buttons are also disposed with their images. Gantt menu items
        ' are disposed with their images after the clear.
        If p_type = eTypeChargementListe.Edition Then
            For Each cboItem In rbtEdition_Etendre_selection.DropDownItems
                If TypeOf cboItem Is RibbonButton Then
                    RemoveHandler cboItem.Click, AddressOf rbtSelection_Click
                    If Not DirectCast(cboItem, RibbonButton).SmallImage Is Nothing Then DirectCast(cboItem, RibbonButton).SmallImage.Dispose()
                    cboItem.Dispose()
                End If
            Next
            rbtEdition_Etendre_selection.DropDownItems.Clear()
        ElseIf p_type = eTypeChargementListe.Criteres_Rapides Then
            For Each chbItem In rbcAccueil_Contexte.DropDownItems
                If TypeOf chbItem Is RibbonButton Then
                    RemoveHandler chbItem.Click, AddressOf rbtContexte_Click
                    If Not DirectCast(chbItem, RibbonButton).SmallImage Is Nothing Then DirectCast(chbItem, RibbonButton).SmallImage.Dispose()
                    chbItem.Dispose()
                End If
            Next
            rbcAccueil_Contexte.DropDownItems.Clear()

        ElseIf p_type = eTypeChargementListe.Gantt Then
            If Not IsNothing(_frmGantt) Then
                For Each tsmItem In _frmGantt.pop_Tache_Etendre_Selection.DropDownItems
                    If TypeOf tsmItem Is System.Windows.Forms.ToolStripMenuItem Then
                        RemoveHandler tsmItem.Click, AddressOf rbtSelection_Click
                    End If
                Next
                Dim tsiAnciens(_frmGantt.pop_Tache_Etendre_Selection.DropDownItems.Count - 1) As System.Windows.Forms.ToolStripItem
                _frmGantt.pop_Tache_Etendre_Selection.DropDownItems.CopyTo(tsiAnciens, 0)
                _frmGantt.pop_Tache_Etendre_Selection.DropDownItems.Clear()
                For Each tsiAncien As System.Windows.Forms.ToolStripItem In tsiAnciens
                    If Not tsiAncien.Image Is Nothing Then
                        tsiAncien.Image.Dispose()
                    End If
                    tsiAncien.Dispose()
                Next
            End If
        End If

        ' GetValues returns every declared value, so adding an enum member with the right
        ' attributes adds it to the lists without further code here.
        tcdm = [Enum].GetValues(GetType(eCleCriteresRapides)).GetEnumerator()

        While tcdm.MoveNext()
            int_i = CInt(tcdm.Current)
            ' cle_critere_rapide is used here only for its type; each integer is boxed back into
            ' the enum so that claEnumAcces can read that member's attributes.
            cle_critere = DirectCast([Enum].ToObject(cle_critere_rapide.GetType(), int_i), [Enum])

            str_Libelle_Critere = claEnumAcces.GetDescription(cle_critere)
            str_localisation = claEnumAcces.GetSourceLocalisation(cle_critere, My.Resources.ID_RES)
            type_critere = claEnumAcces.GetTypesCriteresRapides(cle_critere)
            str_Image = claEnumAcces.GetImageCritere(cle_critere)
            claEnumAcces.GetAttribut_Data_Select(cle_critere, l_type_l_uo, str_Table, str_Champs, "", "", "")
            type_Gestion = claEnumAcces.GetGestionConfig(cle_critere)
            int_NumeroDataSelect = claEnumAcces.GetNumeroDataSelect(cle_critere)

            ' A criterion is kept when its TypePlanning attribute is at least the current planning
            ' type. Example: attribute 1 against planning type 2 is skipped, while 2 or 3 is kept.
            If Not (claEnumAcces.GetAttribut_TypePlanning(cle_critere) < _oPlanning.Type_Planning) Then
                cle_critere_rapide = CType(int_i, eCleCriteresRapides)
                Select Case type_critere
                    Case eTypesCriteresRapides.Liste_multiple
                        If Not type_Gestion Is Nothing Then
                            Dim AppGestion As claAppGestionRoot = Nothing
                            Try

                                ' type_Gestion needs a public constructor taking (_oBag,
                                ' _oPlanning). If that constructor is missing or Charger
                                ' throws, the Catch below unloads a created manager, drops only
                                ' this criterion and the loop goes on.
                                AppGestion = DirectCast(System.Activator.CreateInstance(type_Gestion, _oBag, _oPlanning), claAppGestionRoot)
                                ' After a successful DirectCast this test is False only when
                                ' AppGestion is Nothing.
                                If TypeOf AppGestion Is claAppGestionRoot Then
                                    ' Charger loads the record chosen by the criterion's
                                    ' data-select number. The str_Champs field of that record is
                                    ' passed as the info text that fills the localized label.
                                    If AppGestion.Charger(int_NumeroDataSelect) Then
                                        str_Ressource_ = claEnumAcces.GetCodeLocalisation(cle_critere_rapide)
                                        CreationBoutonList(str_Ressource_, str_Libelle_Critere, CStr(AppGestion.Enregistrement(str_Champs)), str_Image, p_type, int_i, str_localisation)
                                    End If
                                    ' Decharger runs after every Charger call, whether or not
                                    ' loading succeeded.
                                    AppGestion.Decharger()
                                    AppGestion = Nothing
                                Else
                                    AppGestion = Nothing
                                End If
                            Catch ex As Exception
                                If Not AppGestion Is Nothing Then
                                    Try
                                        AppGestion.Decharger()
                                    Catch
                                    End Try
                                    AppGestion = Nothing
                                End If
                            End Try

                        End If
                    Case eTypesCriteresRapides.Utilisateur
                        ' Scans the planning's public instance properties for the dataset type
                        ' named by the criterion. One button is added for each matching property
                        ' whose str_Table table has rows.
                        For Each tpi As PropertyInfo In _oPlanning.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty)
                            If tpi.PropertyType Is l_type_l_uo Then
                                Dim ds As DataSet = DirectCast(_oPlanning.GetType.InvokeMember(tpi.Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, _oPlanning, Nothing), DataSet)
                                If Not ds Is Nothing Then
                                    If Not ds.Tables(str_Table).Rows.Count <= 0 Then
                                        ' These two criteria insert the registry's lowercased
                                        ' resource code into %1. Example: a code of "Poste" gives
                                        ' "Même poste". Their text is looked up in this project's
                                        ' resources.
                                        If cle_critere_rapide = eCleCriteresRapides.Même_Ressource_Créneau_time Then
                                            str_Ressource_ = "_#2112" 'Même ressource créneau time (Xtime ?)
                                            str_localisation = My.Resources.ID_RES
                                            str_Libelle_Critere = _oBag.Local.GetText(My.Resources.ID_RES, "_#2112", "Même %1", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Ressource_Code).ToLower())

                                        ElseIf cle_critere_rapide = eCleCriteresRapides.Même_Ressource_Créneau_time_après_tâche_courante Then
                                            str_Ressource_ = "_#2113" 'Même ressource créneau time Tâche suivante (Xtime ?)
                                            str_localisation = My.Resources.ID_RES
                                            str_Libelle_Critere = _oBag.Local.GetText(My.Resources.ID_RES, "_#2113", "Même %1 après la tâche courante", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Planning, eCleSysRegistre_Ressource.Ressource_Code).ToLower())
                                        Else
                                            str_Ressource_ = claEnumAcces.GetCodeLocalisation(cle_critere_rapide)
                                        End If
                                        CreationBoutonList(str_Ressource_, str_Libelle_Critere, "", str_Image, p_type, int_i, str_localisation)
                                    End If
                                End If
                            End If
                        Next

                    ' Three criteria depend on extra state and need an open planning; every other
                    ' criterion of these two types always gets an item.
                    Case eTypesCriteresRapides.Filtre_avec_saisie, eTypesCriteresRapides.Liste_multiple_changeable
                        str_Ressource_ = claEnumAcces.GetCodeLocalisation(cle_critere_rapide)
                        If Planning_Ouvert AndAlso int_i = eCleCriteresRapides.Dernière_Liste_Recherche Then
                            ' Shown only when the current search-list name is not blank. The name
                            ' is appended after " : ", so "Urgents" gives "<label> : Urgents".
                            If _strNomListeRechercheCourante.Trim().Length > 0 Then
                                btn = CreationBoutonList(str_Ressource_, str_Libelle_Critere, "", str_Image, p_type, int_i, str_localisation)
                                ' CreationBoutonList returns Nothing for the Gantt list, so the
                                ' suffix is applied only to ribbon buttons.
                                If Not btn Is Nothing Then
                                    btn.Text = btn.Text & " : " & _strNomListeRechercheCourante
                                End If
                            End If
                        ElseIf Planning_Ouvert AndAlso int_i = eCleCriteresRapides.Dernier_import Then
                            ' Needs AvecDependance entry mode, Avancé access, the last-import
                            ' registry flag and a non-empty task list from the last import.
                            If _oPlanning.ModeSaisie = eModeSaisie.AvecDependance AndAlso _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Avancé) Then
                                If CBool(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Général, eSousChapitreSysRegistre_General.Import, eCleSysRegistre_Import.Dernière_Liste_Import)) AndAlso Not _ListeTaches_DernierImport Is Nothing AndAlso _ListeTaches_DernierImport.Count > 0 Then
                                    CreationBoutonList(str_Ressource_, str_Libelle_Critere, "", str_Image, p_type, int_i, str_localisation)
                                End If
                            End If
                        ElseIf Planning_Ouvert AndAlso int_i = eCleCriteresRapides.Liste_erreurs Then
                            ' Needs SansDependance or AvecDependance mode, Avancé access and at
                            ' least one current task flagged SUP_A_CONTROLER = 1.
                            If (_oPlanning.ModeSaisie = eModeSaisie.SansDependance Or _oPlanning.ModeSaisie = eModeSaisie.AvecDependance) AndAlso _
                                         _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Avancé) AndAlso _
                                         _oPlanning.dsTache.TACHE.Select("SUP_A_CONTROLER = 1", "", DataViewRowState.CurrentRows).Length > 0 Then
                                CreationBoutonList(str_Ressource_, str_Libelle_Critere, "", str_Image, p_type, int_i, str_localisation)
                            End If
                        Else
                            CreationBoutonList(str_Ressource_, str_Libelle_Critere, "", str_Image, p_type, int_i, str_localisation)
                        End If
                    Case eTypesCriteresRapides.Séparateur

                        ' A separator's Value is its numeric key. The edition list gets it only
                        ' when the ListeSelection attribute is set, the quick-criteria combo
                        ' always gets it, and the Gantt pop-up never does.
                        Dim RibbonSeparator1 As New RibbonSeparator()
                        RibbonSeparator1.Value = CStr(int_i)
                        If p_type = eTypeChargementListe.Edition Then
                            If claEnumAcces.GetAttribut_ListeSelection(cle_critere) Then
                                rbtEdition_Etendre_selection.DropDownItems.Add(RibbonSeparator1)
                            End If
                        ElseIf p_type = eTypeChargementListe.Criteres_Rapides Then
                            rbcAccueil_Contexte.DropDownItems.Add(RibbonSeparator1)
                        End If
                End Select
            End If
        End While
    End Sub

    ''' <summary>
    ''' Creates one list entry and returns it. For the Gantt list the result is always Nothing,
    ''' because a ToolStripMenuItem is created instead of a ribbon button.
    ''' </summary>
    Private Function CreationBoutonList(ByVal p_localisation As String, ByVal p_text As String, ByVal p_infoText As String, ByVal p_image As String, ByVal p_type As eTypeChargementListe, ByVal p_value As Integer, Optional ByVal p_strSourceLocalisation As String = "") As RibbonButton
        Dim btn As System.Windows.Forms.RibbonButton = Nothing
        Dim cle_critere As System.Enum = Nothing
        Dim cle_critere_rapide As eCleCriteresRapides
        Dim tsm As System.Windows.Forms.ToolStripMenuItem
        ' An empty source falls back to ID_RES; the source is later parsed with CInt to pick the
        ' resource set for GetText.
        If p_strSourceLocalisation = "" Then
            p_strSourceLocalisation = My.Resources.ID_RES
        End If
        If p_type = eTypeChargementListe.Gantt Then
            ' For the Gantt list an item is made only when the criterion carries the
            ' ListeSelection attribute; its integer key goes into Tag for rbtSelection_Click.
            cle_critere = DirectCast([Enum].ToObject(cle_critere_rapide.[GetType](), p_value), System.Enum)
            If claEnumAcces.GetAttribut_ListeSelection(cle_critere) Then
                tsm = New System.Windows.Forms.ToolStripMenuItem()
                tsm.Text = CStr(_oLocal.GetText(CInt(p_strSourceLocalisation), p_localisation, p_text, p_infoText).Clone())
                If p_image <> String.Empty Then
                    ' Each item gets its own clone of the resource image, which AjoutDansListe
                    ' disposes on the next rebuild.
                    tsm.Image = CType(CType(My.Resources.Images.ResourceManager.GetObject(p_image), System.Drawing.Image).Clone(), System.Drawing.Image)
                End If
                tsm.Tag = p_value
                If Not _frmGantt Is Nothing Then
                    _frmGantt.pop_Tache_Etendre_Selection.DropDownItems.Add(tsm)
                End If
                AddHandler tsm.Click, AddressOf rbtSelection_Click
            End If
        Else
            btn = New RibbonButton
            btn.Value = CStr(p_value)
            ' Code_Localisation keeps the resource code on the button next to its translated text.
            btn.Code_Localisation = p_localisation
            btn.Text = CStr(_oLocal.GetText(CInt(p_strSourceLocalisation), p_localisation, p_text, p_infoText).Clone())
            If p_image <> String.Empty Then
                btn.SmallImage = CType(CType(My.Resources.Images.ResourceManager.GetObject(p_image), System.Drawing.Image).Clone(), System.Drawing.Image)
            End If
            ' An edition button is added and wired only with the ListeSelection attribute; without
            ' it the button is still returned but belongs to no list. Quick-criteria buttons are
            ' always added.
            If p_type = eTypeChargementListe.Edition Then
                cle_critere = DirectCast([Enum].ToObject(cle_critere_rapide.[GetType](), p_value), [Enum])
                If claEnumAcces.GetAttribut_ListeSelection(cle_critere) Then
                    rbtEdition_Etendre_selection.DropDownItems.Add(btn)
                    AddHandler btn.Click, AddressOf rbtSelection_Click
                End If
            ElseIf p_type = eTypeChargementListe.Criteres_Rapides Then
                rbcAccueil_Contexte.DropDownItems.Add(btn)
                AddHandler btn.Click, AddressOf rbtContexte_Click
            End If
        End If
        Return btn
    End Function


#End Region

#End Region

End Class
