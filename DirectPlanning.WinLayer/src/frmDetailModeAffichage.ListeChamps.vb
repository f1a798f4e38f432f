' Builds the tree of data fields a user can pick for the display mode: it resets _ds_ListeChamp,
' then adds top-level nodes (task, resource group, resource, operation, entities, technical
' elements, markers) with Lignes_Ajouter_1_Noeud and the fields under them with
' Lignes_Ajouter_1_Champ, each linked to its parent by code. Field keys come from
' claZoneDonnee.BuildUniqueKey or are literal strings. Labels come from localized texts with
' French defaults, from system-registry values, or from the entity, technical-element and marker
' configuration. The planning type of _oPlanning decides which sections appear and whether labels
' are fixed texts or registry values, and blank parameter labels produce no field.
Imports DirectPlanning.WinLayer.VBCSInterop
Imports DirectPlanning.UtilitaireWorkflow
Imports System.Resources
Imports CalreVo.Kernel

Imports System.Math

Partial Public Class frmDetailModeAffichage
    Inherits DirectPlanning.WinLayer.frmDetailRoot
#Region "Declaration des membres"
#End Region

#Region "Base"
    ''' <summary>
    ''' Rebuilds the whole field list on each call. cod_parent is reused throughout: each section
    ''' sets it to its node code before adding fields, so a field added after a section change lands
    ''' under the new node. Each node is added before the fields that name it as parent.
    ''' </summary>
    Private Sub Lignes_Charger_Liste_Champs()
        Dim cod_parent, cod_champ As String

        ' A fresh dataset replaces the previous one, so calling this again does not duplicate rows
        ' from an earlier load.
        _ds_ListeChamp = New dsListeChamp

        ' First row, with no parent and the key "?", labelled by the localized text whose default
        ' is "< Aucun >", so a "none" choice is listed ahead of all real fields.
        Lignes_Ajouter_1_Champ("", "?", _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1746", "< Aucun >"))

        '========================================================================================
        '   LES CHAMPS DES TACHES ORDO
        '========================================================================================
        cod_parent = "TACHE"
        ' The top-level node has an empty parent code; its fields below use "TACHE" as their
        ' parent.
        Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1747", "Tâche"))
        '---------------------------------------------------------------------------
        '   SECTION ID
        '---------------------------------------------------------------------------
        Dim prefixe, nomTable As String
        ' index_para is reused for the task parameter loop, the group and resource keys, the
        ' entity numbers and the operation keys, so each section sets it again before use.
        Dim index_para As Integer
        ' Inside this block, .Type_Planning and .SysRegistre refer to _oPlanning.
        With _oPlanning
            '   Tache : N°  tâche
            prefixe = "TACHE" : cod_champ = claZoneDonnee.BuildUniqueKey("ID", prefixe, 0, 0)
            ' Keys built here pass 0 for both numeric arguments of BuildUniqueKey, since a task
            ' has one ID, one ERP ID and one description.
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0331", "N° de la tâche"))

            '   Tache : Identifiant ERP
            'prop 82168
            cod_champ = claZoneDonnee.BuildUniqueKey("ID_ERP", prefixe, 0, 0)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1748", "Identifiant ERP de la tâche"))

            '---------------------------------------------------------------------------
            '   SECTION DESCRIPTION
            '---------------------------------------------------------------------------
            '   Tache : Description
            cod_champ = claZoneDonnee.BuildUniqueKey("LIB", prefixe, 0, 0)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1329", "Descriptif de la tâche"))

            '   Tache : Quantité restant à produire
            If (.Type_Planning = eTypePlanning.Planning_d_ordonnancement) Then
                cod_champ = "QTE_PREVUE_TACHE"
                ' Planned quantity is listed only for Planning_d_ordonnancement; other planning
                ' types get neither quantity field.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1343", "Quantité prévue"))
                ' The realised quantity is added only when the registry flag GestionProduit under
                ' General/Taches is off, so with that flag on only the planned quantity is listed.
                If Not .SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.GestionProduit) Then
                    cod_champ = "QTE_REALISEE_TACHE"
                    Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1351", "Quantité réalisée"))
                End If
            End If
            ' 21/05/2012 : GLPI3782
            cod_champ = "LIB_ALERTE_MANUELLE_TACHE"
            ' This field is added for every planning type, outside both planning-type tests.
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1749", "Libellé Alerte manuelle"))
            '---------------------------------------------------------------------------
            '   SECTION PLANNING
            '---------------------------------------------------------------------------
            If (.Type_Planning <> eTypePlanning.Planning_de_lancement) Then
                ' 03/05/2012 gestion API / Lancement

                '   Tache : Dates au plus tôt / Dates au plus tard : Réelles
                ' prop 82170
                cod_champ = "DATE_DEBUT_PLUS_TOT_REELLE_TACHE" : cod_parent = "TACHE"
                ' The four date fields and their week-number variants are skipped for
                ' Planning_de_lancement and shown for every other type. cod_parent is set to
                ' "TACHE" again here, which leaves it unchanged.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3279", "Date de début au plus tôt réelle"))
                ' Resid G17
                cod_champ = claZoneDonnee.BuildUniqueKey("EXT", "TACHE", 1, 0)
                ' Each date gets a second field keyed "EXT" with third argument 1 to 4; its label
                ' is the date label joined with the localized " (Numéro de semaine)" suffix.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3279", "Date de début au plus tôt réelle") + _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0000", " (Numéro de semaine)"))
                ' --------

                ' prop 82170
                cod_champ = "DATE_FIN_AU_PLUS_TARD_REELLE_TACHE" : cod_parent = "TACHE"
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3280", "Date de fin au plus tard réelle "))
                ' Resid G17
                cod_champ = claZoneDonnee.BuildUniqueKey("EXT", "TACHE", 2, 0)
                ' Second date variant: "EXT" number 2 pairs with the latest end date above.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#3280", "Date de fin au plus tard réelle ") + _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0000", " (Numéro de semaine)"))
                ' --------

                '   Tache : Dates au plus tôt / Dates au plus tard : Imposées
                ' prop 82170
                cod_champ = "DATE_DEBUT_PLUS_TOT_SAISIE_TACHE" : cod_parent = "TACHE"
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1750", "Date de début au plus tôt imposée"))
                ' Resid G17
                cod_champ = claZoneDonnee.BuildUniqueKey("EXT", "TACHE", 3, 0)
                ' Third date variant: "EXT" number 3 pairs with the imposed earliest start.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1750", "Date de début au plus tôt imposée") + _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0000", " (Numéro de semaine)"))
                ' -------

                ' prop 82170
                cod_champ = "DATE_FIN_PLUS_TARD_SAISIE_TACHE" : cod_parent = "TACHE"
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1751", "Date de fin au plus tard imposée "))
                ' Resid G17
                cod_champ = claZoneDonnee.BuildUniqueKey("EXT", "TACHE", 4, 0)
                ' Fourth date variant: "EXT" number 4 pairs with the imposed latest end.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1751", "Date de fin au plus tard imposée ") + _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0000", " (Numéro de semaine)"))
                ' -------
            End If

            '---------------------------------------------------------------------------
            '   SECTION PARAMETRAGE
            '---------------------------------------------------------------------------
            Dim val As String
            ' Reads the ten task parameter labels LIB1 to LIB10 from the registry. Only a
            ' non-empty label adds a field, and the key carries the loop index, not a running
            ' count. Example: if only LIB3 is set to "Couleur", a single field keyed
            ' BuildUniqueKey("PARAM", "TACHE", 0, 3) with label "Couleur" is added.
            For index_para = 1 To 10
                ' Resets val so a value from the previous pass is never reused.
                val = String.Empty
                Select Case index_para
                    Case 1 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB1))
                    Case 2 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB2))
                    Case 3 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB3))
                    Case 4 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB4))
                    Case 5 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB5))
                    Case 6 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB6))
                    Case 7 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB7))
                    Case 8 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB8))
                    Case 9 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB9))
                    Case 10 : val = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.LIB10))
                End Select
                ' The test is on the untrimmed length, so a label made only of spaces still adds a
                ' task field; the resource parameters further down trim first.
                If (val.Length > 0) Then
                    cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", "TACHE", 0, index_para)
                    ' cod_parent is still "TACHE" here, whichever planning branch ran above.
                    Lignes_Ajouter_1_Champ(cod_parent, cod_champ, val)
                End If
            Next
        End With

        '========================================================================================
        '   LES CHAMPS DES RESSOURCES
        '========================================================================================

        ' Groupe de machine pour l'export
        cod_parent = "GROUPE_RESSOURCE"
        ' For Planning_d_ordonnancement the group node and its fields use fixed localized labels
        ' ("Section" and so on); for other types the labels are read from the registry's
        ' General/Ressources chapter, so the configuration names them.
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0196", "Section"))
        Else
            Lignes_Ajouter_1_Noeud("", cod_parent, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.Famille_ressource)))
        End If

        ' The group uses instance number 1 in its keys, with 0 as the last argument.
        prefixe = "GROUPE_RESSOURCE" : index_para = 1
        ' Code groupe ressource
        cod_champ = claZoneDonnee.BuildUniqueKey("COD", prefixe, index_para, 0)
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0197", "Code section"))
        Else
            ' Registry value CodeFamille labels the group code field outside
            ' Planning_d_ordonnancement.
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.CodeFamille)))
        End If

        ' Libellé groupe ressource
        cod_champ = claZoneDonnee.BuildUniqueKey("LIB", prefixe, index_para, 0)
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#0198", "Libellé section"))
        Else
            ' Registry value LibelleFamille labels the group description field in the same case.
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LibelleFamille)))
        End If

        '---------------------------------------------------------------------------
        '   SECTION RESSOURCE
        '---------------------------------------------------------------------------
        cod_parent = "RESSOURCE"
        ' The resource node follows the same rule as the group: a fixed "Machine" label for
        ' Planning_d_ordonnancement, otherwise the registry's Ressource value.
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1327", "Machine"))
        Else
            Lignes_Ajouter_1_Noeud("", cod_parent, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.Ressource)))
        End If
        ' Resource keys use instance 1; the parameter keys below reuse this index_para as their
        ' third argument.
        prefixe = "RESSOURCE" : index_para = 1
        ' Code ressource
        cod_champ = claZoneDonnee.BuildUniqueKey("COD", prefixe, index_para, 0)
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1741", "Code machine"))
        Else
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.CodeRessource)))
        End If

        ' Libellé ressource
        cod_champ = claZoneDonnee.BuildUniqueKey("LIB", prefixe, index_para, 0)
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1742", "Libellé machine"))
        Else
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LibelleRessource)))

        End If
        ' prop 82169
        If (_oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement) Then
            ' The work-unit code and description use the "UNITE_OEUVRE" prefix in their keys but
            ' are placed under the RESSOURCE node, and only for Planning_d_ordonnancement.
            cod_champ = claZoneDonnee.BuildUniqueKey("COD", "UNITE_OEUVRE", 1, 0)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1752", "Code Unité d'œuvre"))
        End If

        If (_oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement) Then
            ' Work-unit description, under the same condition as the work-unit code above.
            cod_champ = claZoneDonnee.BuildUniqueKey("LIB", "UNITE_OEUVRE", 1, 0)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1753", "Libellé Unité d'œuvre"))
        End If

        ' Paramétrage sur la ressource
        Dim para As String
        ' Each of the ten resource parameter labels is read, trimmed and tested, and a field is
        ' added only when it is not blank. The last key argument is the parameter number, so gaps
        ' stay in place. Example: LIB2 = "Atelier" and LIB1 blank give one field
        ' BuildUniqueKey("PARAM", "RESSOURCE", 1, 2).
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB1))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 1)
            ' The label shown is the untrimmed registry value, read a second time.
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB1)))
        End If
        ' Parameter 2: same blank test and key pattern as parameter 1.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB2))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 2)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB2)))
        End If
        ' Parameter 3: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB3))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 3)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB3)))
        End If
        ' Parameter 4: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB4))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 4)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB4)))
        End If
        ' Parameter 5: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB5))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 5)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB5)))
        End If
        ' Parameter 6: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB6))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 6)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB6)))
        End If
        ' Parameter 7: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB7))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 7)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB7)))
        End If
        ' Parameter 8: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB8))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 8)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB8)))
        End If
        ' Parameter 9: same blank test and key pattern.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB9))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 9)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB9)))
        End If
        ' Parameter 10: same blank test and key pattern, ending the resource parameters.
        para = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB10))
        If (para.Trim.Length > 0) Then
            cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, index_para, 10)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Ressources, eCleSysRegistre_Ressource.LIB10)))
        End If
        '---------------------------------------------------------------------------
        '   SECTION OPERATION
        '---------------------------------------------------------------------------
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            ' The operation section exists only for Planning_d_ordonnancement. Its node code is
            ' "OPERATION", while its field keys use the prefix "ACTIVITE_TACHE".
            cod_parent = "OPERATION"
            Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1328", "Opération"))
            ' Operation keys use instance number 1.
            index_para = 1
            ' Code opération
            cod_champ = claZoneDonnee.BuildUniqueKey("COD", "ACTIVITE_TACHE", index_para, 0)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1743", "Code opération"))
            ' Libellé opération
            cod_champ = claZoneDonnee.BuildUniqueKey("LIB", "ACTIVITE_TACHE", index_para, 0)
            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1744", "Libellé opération"))
        End If

        '========================================================================================
        '   LES CHAMPS DES ENTITES
        '========================================================================================
        cod_parent = "ENTITE"
        ' This node is added even when no entity is configured, unlike the technical-element node
        ' further down.
        Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1567", "Entités"))

        ' One child node per configured entity. Rows marked Deleted are skipped, because reading
        ' columns of a deleted DataRow throws.
        For Each entite As dsConfigEntite.CONFIG_ENTITERow In _oPlanning.dsConfigEntite.CONFIG_ENTITE.Rows
            If entite.RowState <> DataRowState.Deleted Then
                ' The entity number becomes the instance index, so its code, description and
                ' parameter keys are told apart from those of other entities.
                prefixe = "ENTITE" : index_para = entite.NUM_ENTITE
                ' Each entity gets its own node code from BuildKey, and its fields use that code
                ' as parent. The node itself sits under "ENTITE".
                cod_parent = claStrDonnee.BuildKey(prefixe, index_para)
                Lignes_Ajouter_1_Noeud("ENTITE", cod_parent, entite.LABEL_ENTITE)

                ' Entite : Code
                cod_champ = claZoneDonnee.BuildUniqueKey("COD", prefixe, index_para, 0)
                ' Field labels come from the entity configuration row, not from localized texts.
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, entite.LABEL_COD_ENTITE)
                ' Entite : Libellé
                cod_champ = claZoneDonnee.BuildUniqueKey("LIB", prefixe, index_para, 0)
                Lignes_Ajouter_1_Champ(cod_parent, cod_champ, entite.LABEL_LIB_ENTITE)
                ' Entite : paramétrage
                For index_para = 1 To 10
                    ' Only parameters with a non-empty label produce a field. Example: entity 2
                    ' with only parameter 5 labelled gives BuildUniqueKey("PARAM", "ENTITE", 2,
                    ' 5).
                    If entite.LABEL_PARAM(index_para).Length > 0 Then
                        cod_champ = claZoneDonnee.BuildUniqueKey("PARAM", prefixe, entite.NUM_ENTITE, index_para)
                        Lignes_Ajouter_1_Champ(cod_parent, cod_champ, entite.LABEL_PARAM(index_para))
                    End If
                Next
            End If
        Next

        '========================================================================================
        '   LES CHAMPS DES ELEMENTS TECHNIQUES
        '========================================================================================
        If _oPlanning.Type_Planning = eTypePlanning.Planning_d_ordonnancement Then
            ' Technical elements are listed only for Planning_d_ordonnancement.
            cod_parent = "ELEMENT_TECHNIQUE"
            ' The parent node is added only when the table has rows. Count includes rows marked
            ' Deleted, which the loop below skips.
            If _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Rows.Count > 0 Then
                Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1754", "Elements techniques"))
            End If
            For Each elmTech As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow In _oPlanning.dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUE.Rows
                ' Deleted rows are skipped for the same reason as entities: their column values
                ' cannot be read.
                If elmTech.RowState <> DataRowState.Deleted Then

                    prefixe = "ELEMENT_TECHNIQUE" : index_para = elmTech.NUM_ELEMENT_TECHNIQUE
                    cod_parent = claStrDonnee.BuildKey(prefixe, index_para)
                    ' Each element gets a node keyed by its number under "ELEMENT_TECHNIQUE", with
                    ' a code and a description field but no parameter fields.
                    Lignes_Ajouter_1_Noeud("ELEMENT_TECHNIQUE", cod_parent, elmTech.LABEL_ELEMENT_TECHNIQUE)

                    ' Element technique : Code
                    cod_champ = claZoneDonnee.BuildUniqueKey("COD", prefixe, index_para, 0)
                    ' Both field labels come from the configuration row of the element.
                    Lignes_Ajouter_1_Champ(cod_parent, cod_champ, elmTech.LABEL_COD_ELEMENT_TECHNIQUE)
                    ' Element technique : Libellé
                    cod_champ = claZoneDonnee.BuildUniqueKey("LIB", prefixe, index_para, 0)
                    Lignes_Ajouter_1_Champ(cod_parent, cod_champ, elmTech.LABEL_LIB_ELEMENT_TECHNIQUE)

                End If
            Next
        End If


        '*****************
        'Les MARQUEURS
        '*****************
        Dim obj_config_marqueur As New claAppgestionConfigMarqueur(_oBag, _oPlanning)
        ' The "MARQUEUR" node is always added; the marker nodes under it are keyed "MARQUEUR_"
        ' followed by the marker index.
        cod_parent = "MARQUEUR"
        Lignes_Ajouter_1_Noeud("", cod_parent, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1542", "Marqueurs"))
        Dim index_marqueur As Short
        ' Tries each marker index from 1 to cst_PAGE_MARQUEUR_NB_MARQUEUR_MAX, and
        ' obj_config_marqueur is loaded for one index at a time.
        For index_marqueur = 1 To cst_PAGE_MARQUEUR_NB_MARQUEUR_MAX
            ' existe is declared inside the loop and set to False, so each marker is judged on its
            ' own.
            Dim existe As Boolean = False
            ' An index for which Charger returns False adds nothing.
            If obj_config_marqueur.Charger(index_marqueur) Then
                ' A marker is considered only when its label is not blank and TYPE_MARQUEUR is
                ' above 1, so type-1 markers are never listed, even with parameters.
                If obj_config_marqueur.Enregistrement.LABEL_MARQUEUR.Trim.Length > 0 And obj_config_marqueur.Enregistrement.TYPE_MARQUEUR > 1 Then
                    'on teste si un paramétrage existe 
                    Dim y As Integer
                    ' existe becomes True as soon as any of the ten parameter labels is not blank
                    ' after trimming.
                    For y = 1 To 10
                        If obj_config_marqueur.Enregistrement.LABEL_PARAM(y).Trim.Length > 0 Then
                            existe = True
                        End If
                    Next
                    'si marqueur intelligent alors true !!!
                    If obj_config_marqueur.Enregistrement.TYPE_MARQUEUR = 3 Then
                        ' Type 3 is listed even without any parameter label, because it always
                        ' gets the two date fields below.
                        existe = True
                    End If
                    If existe Then
                        ' The marker node code is "MARQUEUR_" with the index, e.g. "MARQUEUR_4";
                        ' the fields below must use that exact string as parent.
                        Lignes_Ajouter_1_Noeud("MARQUEUR", "MARQUEUR_" & index_marqueur, obj_config_marqueur.Enregistrement.LABEL_MARQUEUR)

                        'Marqueur : Dates prévues / effectives
                        If obj_config_marqueur.Enregistrement.TYPE_MARQUEUR = 3 Then

                            ' Date keys are literal strings ending in the marker index, not built
                            ' with BuildUniqueKey. cod_parent switches to the marker node here.
                            cod_champ = "DTE_PREVUE_MARQUEUR_" & index_marqueur : cod_parent = "MARQUEUR_" & index_marqueur

                            ' GetText takes the marker label as an extra argument for the %1
                            ' placeholder in the default text.
                            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1755", "Date de réception prévue : %1", obj_config_marqueur.Enregistrement.LABEL_MARQUEUR))

                            cod_champ = "DTE_EFFECTIVE_MARQUEUR_" & index_marqueur : cod_parent = "MARQUEUR_" & index_marqueur

                            ' Same pattern for the effective date, keyed "DTE_EFFECTIVE_MARQUEUR_"
                            ' plus the index.
                            Lignes_Ajouter_1_Champ(cod_parent, cod_champ, _oLocal.GetText(CInt(My.Resources.ID_RES), "_#1756", "Date de réception effective : %1", obj_config_marqueur.Enregistrement.LABEL_MARQUEUR))
                        End If

                        'Marqueur : paramétrage
                        Dim x As Integer
                        ' Parameter fields are keyed "PARAM_<x>_MARQUEUR_<index>". Example: marker
                        ' 4 of type 2 with only parameter 3 labelled gives one field
                        ' "PARAM_3_MARQUEUR_4" under "MARQUEUR_4".
                        For x = 1 To 10
                            If obj_config_marqueur.Enregistrement.LABEL_PARAM(x).Trim.Length > 0 Then
                                cod_champ = "PARAM_" & x & "_MARQUEUR_" & index_marqueur
                                ' The parent is written as a literal here, so this does not depend
                                ' on cod_parent, which is only reassigned for type-3 markers.
                                Lignes_Ajouter_1_Champ("MARQUEUR_" & index_marqueur, cod_champ, obj_config_marqueur.Enregistrement.LABEL_PARAM(x))
                            End If
                        Next
                    End If
                End If
            End If
            ' Decharger runs on every pass, including when Charger returned False or the marker
            ' was not listed.
            obj_config_marqueur.Decharger()
        Next
    End Sub
#End Region

End Class
