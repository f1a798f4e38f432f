Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Collections.Generic
Imports CalreVo.Kernel10.VSInterface

Partial Public Class frmDetailListeParametrable
    Inherits frmDetailRoot

#Region " Activation du formulaire"

    Public Function Formulaire_Configurer(ByVal p_ModeRecherche As Boolean, _
                    ByVal p_ModeSaisieListe As eModeSaisie, _
                    ByVal p_ModeConsultationForce As Boolean, _
                    ByVal p_LancerAutomatiquement As Boolean, _
                    ByVal p_Identifiant As Integer) As Boolean

        Dim oControl As Object

        _Flag_ModeRecherche = p_ModeRecherche

        ' Effacer le compteur
        lbl_Compteur.Text = ""

        ' A failed identifier setup ends the whole setup before any control is touched. This
        ' is the only path that returns False.
        If Not Formulaire_Configurer_Identifiant(p_ModeSaisieListe, p_Identifiant) Then
            Formulaire_Configurer = False
            Exit Function
        End If

        ' Memorisation de l'environnement
        _Last_Left = Me.Left : _Last_Top = Me.Top
        ' Position and size are captured before Formulaire_Localiser, which may move the
        ' window.
        _Last_Height = Me.Height : _Last_Width = Me.Width
        Formulaire_Localiser()

        ' Le gestionnaire d'impression
        _Win_Print = New claWinPrint(_oBag, Me.PrintDocument1)
        _Win_Print.AdjustmentVisible = True

        ' La configuration de la liste
        _oListeParam = New claAppListeParamTache(_oBag, _oPlanning)
        Me._oListeParam.Initialiser()
        _dt_Groupe = Me._oListeParam.dsListeConfig.dtListeGroupe
        _dt_ChampRef = Me._oListeParam.dsListeConfig.dtListeChamp

        ' Affichage des alertes et controles en fonction du type de planning
        If _oPlanning.Type_Planning = eTypePlanning.PlanningDetailleProduit Then
            ' A product detail planning offers no late, early or cycle alerts and no
            ' completed-task option.
            chk_Uniq_Alerte_Retard.Visible = False
            chk_Uniq_Alerte_RisqueRetard.Visible = False
            chk_Uniq_Alerte_TropTot.Visible = False
            chk_Uniq_Alerte_CycleSysteme.Visible = False
            chk_Inclure_Termine.Visible = False
        End If
        ' The to-check filter exists only for an operational planning.
        If _oPlanning.Type_Planning <> eTypePlanning.PlanningOperationnel Then
            chk_Uniq_AControler.Visible = False
        End If

        ' Titre et type de liste
        If _Flag_ModeRecherche Then
            ' Search mode has no list to save. Save controls, OK, Next and the name panel are
            ' hidden, and Cancel becomes Close.
            _Lib_Fenetre = _oLocal.GetText(My.Resources.ID_RES, "_#0961", "Recherche de tâche(s)")
            Me.Text = _Lib_Fenetre
            mnu_Enregistrer.Visible = False
            btn_ts_Actions_Enregistrer.Visible = False
            ts_Actions_Sep_Enregistrer.Visible = False
            btn_OK.Visible = False
            btn_Suivant.Visible = False
            btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
            pan_Nom_Liste.Visible = False
        ElseIf _ModeSaisie = eModeSaisie.intConsultation Then
            mnu_Enregistrer.Visible = False
            btn_ts_Actions_Enregistrer.Visible = False
            ts_Actions_Sep_Enregistrer.Visible = False
            btn_Annuler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
            pan_Nom_Liste.Visible = False
        Else
            mnu_Enregistrer.Visible = True
            btn_ts_Actions_Enregistrer.Visible = True
            ts_Actions_Sep_Enregistrer.Visible = True
        End If

        ' Forçage mode consultation
        If _oPlanning.ModeSaisie = eModeSaisie.intConsultation OrElse p_ModeConsultationForce Then
            ' The consultation flag follows the planning's mode or the caller's forcing, and it only changes the
            ' Modify button's label.
            _Flag_ModeConsultation = True
        Else
            _Flag_ModeConsultation = False
        End If
        If _Flag_ModeConsultation Then
            btn_Modifier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1474", "Consulter")
        End If

        ' Tâche sélectionnée
        btn_MettreEnEvidence.Enabled = False

        ' Forcer le redessinage des contrôles
        flp_Alerte.FlowDirection = Windows.Forms.FlowDirection.LeftToRight
        For Each oControl In flp_Alerte.Controls
            ' A break after every control puts each alert checkbox on its own line.
            flp_Alerte.SetFlowBreak(oControl, True)
        Next

        ' Charger les formats d'export en acces direct
        Formulaire_Configurer_Export()

        ' Configurer les mode d'affichage des boutons
        If p_ModeRecherche Then
            ' En mode recherche
            Recherche_Charger()
        Else
            ' Dans tous les autres cas ...
            If _ModeSaisie = eModeSaisie.intCreation Then
                ' Passage en mode création du formulaire de saisie
                Formulaire_Saisie_Initialiser()
            Else
                ' Chargement de la saisie du formulaire
                Formulaire_Saisie_Charger(p_Identifiant)
            End If
        End If

        ' Initialisation de la grille
        Grille_Initialiser()

        ' Génération de la liste
        If p_LancerAutomatiquement OrElse (Not _ZoneDonnee_Forcee Is Nothing) Then
            ' Sur demande explicite ou forcage
            Grille_Charger(False)
        Else
            ' Seul le dataset est initialisé, pas les données
            Grille_Creer_Dataset()
            ' Without automatic launch only the empty dataset exists, so the criteria tab is
            ' shown first.
            ongr_Liste.SelectedTab = ong_Criteres
        End If
        ' Set after the grid is built. Formulaire_Saisie_Initialiser clears this flag, and it
        ' is called earlier in this method.
        _FormulaireCharge = True

        ' Agencer l'aspect de la fenêtre
        Me.Formulaire_Agencer()

        ' Demander le recalcul 
        Formulaire_Demande_Recalcul()

        ' Serialisation initiale
        _Serialize_Origine = Formulaire_Saisie_Serialiser(False)

        ' Positionnement initial
        If _ModeSaisie = eModeSaisie.intCreation Then
            txt_Nom_liste.Focus()
        Else
            ' Outside creation, focus goes to the Close button. In creation it goes to the
            ' name box above.
            btn_Fermer.Select()
            btn_Fermer.Focus()
        End If

        Return True
    End Function

    Private Sub Formulaire_Configurer_Export()
        Dim objEnum As [Enum] = Nothing
        Dim estFormatExport As eTypeExportFichier
        Dim strLibExport As String
        Dim strSourceCodeLocExport As String
        Dim strExportImage As String
        Dim strExportCodeLoc As String
        Dim oExportItem As ToolStripItem
        Dim intBoucle As Integer

        ' Remplir le menu d'export
        For Each intBoucle In [Enum].GetValues(GetType(eTypeExportFichier)).Cast(Of eTypeExportFichier).Distinct
            estFormatExport = CType(intBoucle, eTypeExportFichier)
            strLibExport = claEnumAcces.GetDescription(estFormatExport)
            strExportCodeLoc = claEnumAcces.GetCodeLocalisation(estFormatExport)
            strSourceCodeLocExport = claEnumAcces.GetSourceLocalisation(estFormatExport, 0)
            strExportImage = claEnumAcces.GetImageCritere(estFormatExport)
            oExportItem = btn_ts_Actions_Export.DropDownItems.Add( _
                                _oBag.Local.GetText(CType(strSourceCodeLocExport, Integer), strExportCodeLoc, strLibExport))
            ' Name holds the enum member name and Tag the value itself. The visible text is
            ' localised and cannot identify the format.
            oExportItem.Name = estFormatExport.ToString
            oExportItem.ToolTipText = oExportItem.Text
            oExportItem.Image = CType(My.Resources.Images.ResourceManager.GetObject(strExportImage), System.Drawing.Image)
            oExportItem.Tag = estFormatExport
        Next intBoucle

        ' Dériver le menu de bouton sur l'extension par défaut
        _Id_Tableur = CType(_oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.TypeExportFichier), Integer)
        ' Item 0 is the first value returned by Enum.GetValues. It is relabelled after the
        ' user's spreadsheet setting, for example 1 gives OpenOffice while 0 or 2 gives Excel,
        ' and the date format is read to match.
        oExportItem = btn_ts_Actions_Export.DropDownItems(0)
        Select Case _Id_Tableur
            Case eTypeTableurExport.OpenOffice
                _Format_Date_Tableur = CType(_oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Export_Format_Date_Oo), String)
                oExportItem.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "OpenOffice")
                oExportItem.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "OpenOffice")
                oExportItem.Image = My.Resources.Images.fichier_OpenOfficeCalc16
            Case Else
                _Format_Date_Tableur = CType(_oBag.UserGlobalSettings.Get_Valeur(eUserGlobalSettings.Export_Format_Date_xls), String)
                oExportItem.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "Excel")
                oExportItem.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1648", "Export %1", "Excel")
                oExportItem.Image = My.Resources.Images.fichier_Excel16
        End Select
        _Id_TypeExport = eTypeExportFichier.Concoct_table
        ' The toolbar button and the menu entry copy item 0's relabelled text and image.
        Formulaire_Agencer_Export(_Id_TypeExport, oExportItem)
    End Sub

    Private Sub Formulaire_Agencer_Export(ByVal p_Id_Export As eTypeExportFichier, ByVal p_Item As ToolStripItem)
        If Not p_Item Is Nothing Then
            btn_ts_Actions_Export.Text = p_Item.Text
            btn_ts_Actions_Export.ToolTipText = p_Item.ToolTipText
            btn_ts_Actions_Export.Image = p_Item.Image
            ' The table export label is used as it stands. Every other format gets an "Export"
            ' prefix.
            If p_Id_Export = eTypeExportFichier.Concoct_table Then
                mnu_ExportTableur.Text = btn_ts_Actions_Export.Text
            Else
                mnu_ExportTableur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#3125", "Export") & " " & btn_ts_Actions_Export.Text
            End If
            mnu_ExportTableur.Image = btn_ts_Actions_Export.Image
        End If
    End Sub

    Protected Overrides Sub Formulaire_Agencer()

        ' Agencer tous les composants du formulaire
        MyBase.Formulaire_Agencer()

        ' Affichage des restrictions
        Options_Agencer_Restriction()

        ' Affichage des filtres
        Options_Agencer_Uniquement()

        ' Affichage des impressions
        Options_Agencer_Impression()

        ' Applied after the option arrangers, so this hide is the last step.
        If _blnMasquerAPlanifier Then
            chk_Inclure_NonPlanifie.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Only raises the flag. The recalculation itself happens elsewhere.
    ''' </summary>
    Private Sub Formulaire_Demande_Recalcul()
        _Flag_RecalculerListe = True
    End Sub

#End Region

#Region " Saisie du formulaire"

    ''' <summary>
    ''' Initialisation du formulaire en mode saisie
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Initialiser()

        ' Créer le nouvel objet courant 
        _oXML_Origine = New claXMLListeParamTache

        _FormulaireCharge = False

        If Not _Flag_ModeRecherche Then
            _Lib_Fenetre = _oLocal.GetText(My.Resources.ID_RES, "_#1649", "Liste de tâche(s)")
            Me.Text = _Lib_Fenetre & " - " & _oLocal.GetText(My.Resources.ID_RES, "_#0974", "Nouvelle liste")
        End If

        ' Effacement du nom
        txt_Nom_liste.BoxText = ""

        ' Initialiser le positionnement des composants
        Selection_Initialiser_Mode_Affichage()

        ' Initialisation de la nouvelle liste
        _oXML_Origine = Me._oListeParam.Get_New_ListeParam

        ' Forcer le positionnement
        Formulaire_Saisie_Positionner(_oXML_Origine)

    End Sub

    ''' <summary>
    ''' Charger le formulaire en fonction d'un identifiant
    ''' </summary>
    ''' <param name="p_Id_Liste_Parametrable">Identifiant de l'élément</param>
    Protected Sub Formulaire_Saisie_Charger(ByVal p_Id_Liste_Parametrable As Integer)
        Dim oXML_Stream As New claXmlStream()

        _oXML_Origine = New claXMLListeParamTache

        ' Charger le row en mémoire
        _RowModif = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.FindByID_LISTE_PARAMETRABLE(p_Id_Liste_Parametrable)
        ' When the id matches no row, the form is left unpositioned and the title unset.
        ' Formulaire_Configurer carries on and still returns True.
        If _RowModif Is Nothing Then Exit Sub

        ' Construire le titre de la fenêtre
        _Lib_Fenetre = _oLocal.GetText(My.Resources.ID_RES, "_#1649", "Liste de tâche(s)")
        Me.Text = _Lib_Fenetre
        ' Raffraichir le nom du select et le controle lié
        txt_Nom_liste.BoxText = _RowModif.LIB_LISTE_PARAMETRABLE
        ' _strNomListe keeps the name as loaded, and in duplication that is the source list's
        ' name.
        _strNomListe = _RowModif.LIB_LISTE_PARAMETRABLE

        ' Configurer les titres du formulaire
        If _ModeSaisie = eModeSaisie.intDuplication Then
            Me.Text &= " - " & _oLocal.GetText(My.Resources.ID_RES, "_#1650", "Duplication de") & " : " & _RowModif.LIB_LISTE_PARAMETRABLE
            ' The title names the source list, while the name box gets a new label from
            ' DuplicateLibelle.
            txt_Nom_liste.BoxText = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.DuplicateLibelle(_RowModif.LIB_LISTE_PARAMETRABLE)
        Else
            Me.Text &= " - " & _RowModif.LIB_LISTE_PARAMETRABLE
        End If

        ' Initialiser le positionnement des composants
        Selection_Initialiser_Mode_Affichage()

        ' Sérialiser la ligne sous sa forme objet
        oXML_Stream.Deserialiser(_RowModif.SERIALIZE, _oXML_Origine)

        ' Positionner tous les composants
        Formulaire_Saisie_Positionner(_oXML_Origine)
    End Sub

    ''' <summary>
    ''' Effectuer l'affichage des différents onglets
    ''' </summary>
    ''' <param name="p_oXML"></param>
    Private Sub Formulaire_Saisie_Positionner(ByVal p_oXML As claXMLListeParamTache)

        ' Restriction temporelles
        Me.Selection_Positionner_Restrictions_Temporelles(p_oXML.Restriction)

        ' Ressources
        Me.Selection_Positionner_Ressources(p_oXML.Liste_Ressources)

        ' Options
        Me.Selection_Positionner_Options(p_oXML.Options)

        ' Filtre 
        Me.Selection_Positionner_Filtres(p_oXML.Tableau_Filtres)

        ' Tris et impression
        Me.Selection_Positionner_Tri_Impression(p_oXML.Tableau_Tri, p_oXML.Impression)

        ' Champs
        If Not Me.Selection_Positionner_Champs(p_oXML.Tableau_Champs) Then
            ' Garantir au moins les champs standard
            p_oXML = Me._oListeParam.Get_New_ListeParam
            ' When the saved fields cannot be placed, only the columns come from a new default
            ' list. The other tabs keep the loaded values, but the window placement below then
            ' uses the default's window block, since p_oXML now points to it.
            Me.Selection_Positionner_Champs(p_oXML.Tableau_Champs)
        End If

        ' Positionner la structure de la fenêtre 
        If Not _Flag_ModeRecherche Then Me.Selection_Positionner_Fenetre(p_oXML.Fenetre)

    End Sub

    ''' <summary>
    ''' Serialiser dans un format XML du Formulaire
    ''' </summary>
    ''' <param name="p_Avec_Environnement">Gérer l'état de la fenetre</param>
    Private Function Formulaire_Saisie_Serialiser(ByVal p_Avec_Environnement As Boolean) As String

        ' Every call replaces _oXML_Origine with a fresh object filled from the controls, so
        ' calling this for a comparison also discards any object loaded earlier.
        Dim oXML_Stream As New claXmlStream()

        ' Récupérer les données du formulaire
        _oXML_Origine = New claXMLListeParamTache

        ' Restrictions temporelles
        Me.Selection_Enregistrer_Restrictions(_oXML_Origine.Restriction)

        ' Ressources
        Me.Selection_Enregistrer_Ressources(_oXML_Origine.Liste_Ressources)

        ' Options
        Me.Selection_Enregistrer_Options(_oXML_Origine.Options)

        ' Filtre 
        Me.Selection_Enregistrer_Filtres(_oXML_Origine.Tableau_Filtres)

        ' Tris et impression
        Me.Selection_Enregistrer_Tri_Impression(_oXML_Origine.Tableau_Tri, _oXML_Origine.Impression)

        ' Sauvegarder les ordres de champs
        Me.Selection_Enregistrer_Champs(_oXML_Origine.Tableau_Champs)

        ' Renseigner l'etat de la fenêtre
        If Not _Flag_ModeRecherche AndAlso p_Avec_Environnement Then
            ' Forcer la position de la fenetre
            Me.Selection_Enregistrer_Fenetre(_oXML_Origine.Fenetre)
        Else
            ' Search mode, or a call without environment, always writes an empty window block,
            ' so the saved search and the change baselines carry no window position.
            _oXML_Origine.Fenetre = New claXMLListeParamFenetre
        End If

        ' Créer la colonne XML depuis l'objet métier
        Formulaire_Saisie_Serialiser = oXML_Stream.Serialiser(_oXML_Origine)

    End Function

    ''' <summary>
    ''' Controle rapide du formulaire
    ''' </summary>
    Private Function Formulaire_Controler_Saisie() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Abandon de certaines saisies
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Abandonner()
        ' Closing or abandoning in search mode still stores the search, so the next search
        ' opens with these criteria.
        If _Flag_ModeRecherche Then
            Recherche_Enregistrer()
        End If
    End Sub

    ''' <summary>
    ''' Enregistrer la saisie d'un identifiant donné
    ''' </summary>
    ''' <param name="p_Confirmer"></param>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Dim strMsg As String
        Dim iRep As DialogResult
        Dim Flag_Modification As Boolean = False

        ' En mode recherche
        If _Flag_ModeRecherche Then
            ' In search mode the current criteria are always stored as the user's preference,
            ' with no prompt and no name check.
            Recherche_Enregistrer()
            Return True
        End If

        ' En mode vision pas d'enregistrement
        If _ModeSaisie = eModeSaisie.intConsultation Then Return True

        ' Confirmer
        If p_Confirmer Then
            Flag_Modification = ListeParam_Row_Modifie()
            ' A new or duplicated list with no change closes without a prompt and is never
            ' added. In modification mode an unchanged list skips the prompt but still goes on
            ' to validation and is rewritten.
            If _ModeSaisie = eModeSaisie.intCreation _
            OrElse _ModeSaisie = eModeSaisie.intDuplication Then
                'En mode création on ne pose pas de question si rien n'est modifié
                If Not Flag_Modification Then Return True
            End If
            If Flag_Modification Then
                ' Message de confirmation 
                strMsg = _oLocal.GetText(My.Resources.ID_RES, "_#1560", "Voulez-vous enregistrer les modifications apportées ?")
                iRep = MessageBox.Show( _
                                Me, _
                                strMsg, _
                                Me.Text, _
                                MessageBoxButtons.YesNoCancel, _
                                MessageBoxIcon.Question)

                ' Sortir si on ne veut pas enregistrer
                If iRep = Windows.Forms.DialogResult.No Then
                    ' No closes without saving (True). Cancel keeps the window open (False).
                    Return True
                ElseIf iRep = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If
            End If
        End If

        ' Valider les données du formulaire
        If Not Me.Formulaire_Saisie_Valider() Then
            Return False
        End If

        ' Affecter la saisie à la ligne en fonction du mode
        If _ModeSaisie = eModeSaisie.intCreation Then
            ListeParam_Ajouter_Row()
            ' After the first save the mode switches to modification, so the next save updates
            ' this row instead of adding another one.
            _ModeSaisie = eModeSaisie.intModification
        ElseIf _ModeSaisie = eModeSaisie.intDuplication Then
            ListeParam_Dupliquer_Row()
            _ModeSaisie = eModeSaisie.intModification
        Else
            ListeParam_Modifier_Row()
        End If

        ' Forcer le flag d'enregistrement
        _SaisieEnregistree = True

        ' Tout s'est bien passé
        If Not p_Confirmer Then
            ' Message de confirmation 
            strMsg = _oLocal.GetText(My.Resources.ID_RES, "_#1651", "La liste a été sauvegardée.")
            ' The saved message shows only on an explicit save. Saving through the close
            ' prompt stays silent.
            MessageBox.Show(strMsg, _RowModif.LIB_LISTE_PARAMETRABLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Changer le titre
        _Lib_Fenetre = _oLocal.GetText(My.Resources.ID_RES, "_#1649", "Liste de tâche(s)")
        Me.Text = _Lib_Fenetre & " - " & _RowModif.LIB_LISTE_PARAMETRABLE

        ' Rafraichir le contenu du formulaire source
        If Not _frmListeParent Is Nothing Then
            _frmListeParent.Formulaire_Raffraichir_Liste()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Confirmer la validité des paramètres avant enregistrement
    ''' </summary>
    ''' <returns></returns>
    Private Function Formulaire_Saisie_Valider() As Boolean

        Dim intID As Integer
        Dim strMsg As String

        ' Mettre en forme les champs principaux
        txt_Nom_liste.BoxText = Trim(txt_Nom_liste.BoxText)

        ' The name was trimmed just above, so a name made only of spaces is rejected here.
        If txt_Nom_liste.BoxText.Length = 0 Then
            strMsg = _oLocal.GetText(My.Resources.ID_RES, "_#1572", "Le champ '%1' doit être saisi", txt_Nom_liste.LabelText)
            MessageBox.Show(Me, strMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txt_Nom_liste.Focus()
            Return False
        End If

        ' Controle d'existance 
        If _ModeSaisie = eModeSaisie.intCreation _
        OrElse _ModeSaisie = eModeSaisie.intDuplication Then
            ' New and duplicated lists have no row id yet, so 0 is passed. An edited list
            ' passes its own id, so keeping its current name does not count as a clash.
            intID = 0
        Else
            intID = _RowModif.ID_LISTE_PARAMETRABLE
        End If
        If _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.ExistsLibelle(txt_Nom_liste.BoxText, intID) Then
            strMsg = _oLocal.GetText(My.Resources.ID_RES, "_#1652", "La liste '%1' existe déjà", txt_Nom_liste.BoxText)
            MessageBox.Show(Me, strMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txt_Nom_liste.Focus()
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Grille actualisée après modif "

    ''' <summary>
    ''' Mettre a jour la grille liste après modification
    ''' </summary>
    Public Sub Formulaire_Mettre_A_Jour_Taches_Modifiees()

        Dim b_Refresh_ALL As Boolean = False
        Dim intId_Tache As Integer
        Dim oModif As claModifTache
        Dim oRow As DataRow

        ' Parcours des modifs
        Try
            ' Récupérer la sélection courant
            intId_Tache = Grille_Get_Id_Tache_Courant()

            ' Controle global
            For Each oModif In _oPlanning.ColModifTache.Values
                ' Any created or deleted task changes which rows exist, so the whole list is
                ' reloaded. Otherwise only the changed rows are refreshed in place.
                If oModif.Action = eTypeActionModification.Creation _
                OrElse oModif.Action = eTypeActionModification.Suppression Then
                    b_Refresh_ALL = True
                    Exit For
                End If
            Next

            If b_Refresh_ALL Then
                ' Forcer le recalcul des données de la liste 
                Grille_Charger(False)
            Else
                ' Forcer le rafraichissement de la ligne concernée
                For Each oModif In _oPlanning.ColModifTache.Values
                    oRow = Me.Liste_Get_Row_by_Id_Tache(oModif.Id_Tache)
                    ' A modified task that is not in the current list is skipped.
                    If Not oRow Is Nothing Then Me._oListeParam.Refresh_Datarow_Liste(oRow)
                Next
                ' Totals are recalculated only when a grid is attached.
                If Not grs_Liste.DataGrid Is Nothing Then grs_Liste.Calculate()
            End If

            ' Repositionner la sélection si possible
            Grille_Selectionner_Id_Tache(intId_Tache)

        Catch ex As Exception
            MessageBox.Show("Internal error : frmDetailListeParametrable.Formulaire_Mettre_A_Jour_Taches_Modifiees" _
            & Environment.NewLine _
            & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Actualiser toute la grille
    ''' </summary>
    Public Sub Formulaire_Grille_Actualiser()

        Dim intId_Tache_Courant As Integer

        Try
            ' Garder le Tri
            intId_Tache_Courant = Grille_Get_Id_Tache_Courant()

            ' Enregistrer le tri
            Grille_Enregistre_Tri()

            ' Charger la grille 
            Grille_Charger(False)

            ' Remettre le tri en place
            Grille_Restaure_Tri()
            
            ' Remettre le positionnement sur la ligne considérée
            Grille_Selectionner_Id_Tache(intId_Tache_Courant)

        Catch ex As Exception
            MessageBox.Show("Internal error : frmDetailListeParametrable.Formulaire_Mettre_A_Jour_Taches_Modifiees" _
                            & Environment.NewLine _
                            & ex.Message)
        End Try

    End Sub

    Private Sub Grille_Enregistre_Tri()
        ' The DataView sort string is read before Grille_Charger and put back after it, so a
        ' reload keeps the user's column sort.
        _strTriCol = _dv_Liste.Sort
    End Sub

    Private Sub Grille_Restaure_Tri()
        _dv_Liste.Sort = _strTriCol
    End Sub

#End Region

#Region " Mode recherche "

    ''' <summary>
    ''' Récupérer les données de recherche en base de données
    ''' </summary>
    Private Sub Recherche_Charger()
        Dim oXML_Stream As New claXmlStream()
        Dim _oXML_Recherche As claXMLListeParamTache

        Dim strXML As String

        ' Créer le nouvel objet courant 
        _oXML_Recherche = New claXMLListeParamTache

        ' Charge le XML de recherche
        strXML = CType(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Recherche, eSousChapitreSysRegistreUtilisateur.ListeParametrable, eCleSysRegistreUtilisateur_Preferences.Recherche), String)
        ' With no stored search (null or empty), the form starts as a blank new list.
        If String.IsNullOrEmpty(strXML) Then
            Formulaire_Saisie_Initialiser()
            Exit Sub
        End If

        ' Initialiser le positionnement des composants
        Selection_Initialiser_Mode_Affichage()

        ' Sérialiser la ligne sous sa forme objet
        oXML_Stream.Deserialiser(strXML, _oXML_Recherche)

        ' Positionner tous les composants
        Formulaire_Saisie_Positionner(_oXML_Recherche)
    End Sub

    ''' <summary>
    ''' Enregistrer en cours les données de recherche
    ''' </summary>
    Private Sub Recherche_Enregistrer()
        Dim strXML As String

        ' Récupérer les données du formulaire
        strXML = Formulaire_Saisie_Serialiser(True)
        ' The baseline is reset right after the search is saved, so a later change check
        ' starts from what was just stored.
        _Serialize_Origine = Formulaire_Saisie_Serialiser(False)

        ' Sauvegarder en mémoire
        _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.Recherche, eSousChapitreSysRegistreUtilisateur.ListeParametrable, eCleSysRegistreUtilisateur_Preferences.Recherche, strXML)
    End Sub

#End Region

#Region " Mode ajout global "

    ''' <summary>
    ''' Ajouter une ligne à la table 
    ''' </summary>
    Private Sub ListeParam_Ajouter_Row()

        ' Créer la nouvelle ligne
        _RowModif = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.InitNewRow

        ' Effectuer la modification
        ListeParam_Modifier_Row()

        ' Ajouter la ligne à la table en dernier, quand elle est totalement prête
        _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(_RowModif)

    End Sub

    ''' <summary>
    ''' Dupliquer une ligne à la table 
    ''' </summary>
    Private Sub ListeParam_Dupliquer_Row()

        ' Créer la nouvelle ligne après la ligne d'origine
        _RowModif = _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.InitNewRowAt(_RowModif.ORDRE + 1)

        ' Effectuer la modification
        ListeParam_Modifier_Row()

        ' Ajouter la ligne à la table en dernier, quand elle est totalement prête
        _oPlanning.dsListeParametrable.LISTE_PARAMETRABLE.AddLISTE_PARAMETRABLERow(_RowModif)

    End Sub

    ''' <summary>
    ''' Modifier une ligne de la table
    ''' </summary>
    Private Sub ListeParam_Modifier_Row()

        ' The name and the full settings, window state included, are written to the row. The
        ' menus holding parametrable lists are then reloaded so they show the new name.
        With _RowModif
            ' Nom de la liste
            .LIB_LISTE_PARAMETRABLE = txt_Nom_liste.BoxText
            ' The stored row keeps the window state (True), but the change baseline below is
            ' taken without it (False), so moving or resizing the window never counts as an
            ' unsaved change.
            .SERIALIZE = Me.Formulaire_Saisie_Serialiser(True)
        End With

        ' Serialisation initiale
        _Serialize_Origine = Formulaire_Saisie_Serialiser(False)

        ' Demande de raffraichissement des menus
        frmMain.DefInstance.Configuration_Menu_Charger_ListesParametrables()

    End Sub

    ''' <summary>
    ''' Vérifie si un row est modifié ou non
    ''' </summary>
    ''' <returns></returns>
    Private Function ListeParam_Row_Modifie() As Boolean
        Dim p_oXML As New claXMLListeParamTache
        Dim strSerialize As String

        ' The name is compared only outside search mode. With no row yet, any non-empty name
        ' counts as a change.
        If Not _Flag_ModeRecherche Then
            ' Comparer le libellé 
            If _RowModif Is Nothing Then
                If Not String.IsNullOrEmpty(txt_Nom_liste.BoxText) Then
                    Return True
                End If
            Else
                If txt_Nom_liste.BoxText <> _RowModif.LIB_LISTE_PARAMETRABLE Then
                    Return True
                End If
            End If
        End If

        ' Compared without window state, the same way _Serialize_Origine is always built, so
        ' only list settings count as a change.
        strSerialize = Formulaire_Saisie_Serialiser(False)
        If strSerialize <> _Serialize_Origine Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
