' Event-handler half of the parametrable list form: it connects the menu, toolstrip, context menu
' and option controls to form methods kept in the other part of the class. Restriction, filter,
' sort and print-option changes call Formulaire_Demande_Recalcul, and preview, print and file
' export reload the grid through Grille_Charger only when _Flag_RecalculerListe is set. Before a
' print or preview starts, Grille_Configurer_impression copies the print options onto gri_Liste,
' and PrintDocument1_PrintPage then draws each page through _Win_Print. The context-menu handlers
' pass fixed arguments to the Action_Node_* methods. Grille_Exporter_Fichier runs a save dialog,
' an optional reload under a progress window and a write that depends on _Id_TypeExport.
Imports DirectPlanning.ScapLayer
Imports CalreVo.Controls
Imports CalreVo.Kernel

Partial Public Class frmDetailListeParametrable
    Inherits DirectPlanning.WinLayer.frmDetailRoot


    ''' <summary>
    ''' Both parameters are ByRef, so any handler for these delegates must declare sender and e
    ''' ByRef to match the signature.
    ''' </summary>
    Public Delegate Sub Actualise_ListeEventHandler(ByRef sender As Object, ByRef e As System.EventArgs)
    Public Delegate Sub Form_ClosingEventHandler(ByRef sender As Object, ByRef e As System.EventArgs)

#Region "Données"

    ''' <summary>
    ''' Asks for a target path, reloads the grid if a recalculation is pending, then writes
    ''' gri_Liste in the format given by _Id_TypeExport. Cancelling the dialog or the reload leaves
    ''' without writing anything; a success box appears only when the export call returned True.
    ''' </summary>
    Private Sub Grille_Exporter_Fichier()

        Dim oExpFrm As New SaveFileDialog
        Dim sTitre As String
        Dim sExtension, sDesc, sCode_Loc As String
        Dim bRes1 As Boolean

        '-----------------
        ' Initialisation des paramètres d'export
        '-----------------
        sExtension = claEnumAcces.GetAttribut_Source(_Id_TypeExport)
        ' The description and its localisation code become the first entry of the dialog filter,
        ' and the source attribute read just above becomes the file extension.
        sDesc = claEnumAcces.GetDescription(_Id_TypeExport)
        sCode_Loc = claEnumAcces.GetCodeLocalisation(_Id_TypeExport)

        '-----------------
        ' Ouverture Fenetre Windows Enregistrement Fichier
        '-----------------
        With oExpFrm
            .Title = _oBag.Local.GetText(My.Resources.ID_RES, "_#3144", "Exporter dans un fichier")
            If _Flag_ModeRecherche Then
                ' The default title depends on the mode, checked in this order: search mode first,
                ' then consultation, and otherwise the name of the saved list in _RowModif. With
                ' extension "csv", the default file name is the converted title followed by
                ' ".csv".
                sTitre = _oLocal.GetText(My.Resources.ID_RES, "_#0961", "Recherche de tâche(s)")
            Else
                If _ModeSaisie = eModeSaisie.Consulter Then
                    sTitre = _oLocal.GetText(My.Resources.ID_RES, "_#1649", "Liste de tâche(s)")
                Else
                    sTitre = _RowModif.LIB_LISTE_PARAMETRABLE
                End If
            End If
            .FileName = FileTools.Convert_String_to_FileName(sTitre) & "." & sExtension
            .DefaultExt = sExtension
            ' The filter has the form "label|*.ext|All files (*.*)|*.*", which gives two entries.
            ' FilterIndex 1 preselects the first one, the format being exported.
            .Filter = _oBag.Local.GetText(My.Resources.ID_RES, sCode_Loc, sDesc) & "|*." & sExtension & "|" & _
                      _oBag.Local.GetText(My.Resources.ID_RES, "_#1309", "Tous les fichiers") & " (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
            ' Leaving here happens before the progress window starts, so cancelling needs no
            ' cleanup.
            If .ShowDialog <> DialogResult.OK Then Exit Sub
        End With

        '-----------------
        ' RECALCUL DES MARGES LIGNE POUR TOUT LES ENREGISTREMENTS DE LA GRILLE
        '   lorsqu'une ligne est mise en modification, les marges ligne sont ajustées pour elle même,
        '      mais il est difficile de les recalculer pour tous les enregistrements
        '      -> le plus simple est donc de lancer un recalcul complet à chaque sortie
        '   par contre, à la création d'un enregistrement, il faut expliciter le recalcul, car on
        '   commence par le grid = autre facteur en jeu
        '-----------------
        With _oBag.Progression
            .Titre = _oLocal.GetText(My.Resources.ID_RES, "_#1673", "Export %1 de la liste", "CSV")
            .EtatText = _oLocal.GetText(My.Resources.ID_RES, "_#0914", "Etat")
            ' The cancel button is what lets ArretDemande become True during the reload below.
            .AfficherBoutonAnnuler = True
            .Start()
        End With
        ' The list is rebuilt only when a recalculation is pending, so the file matches the
        ' current options. If the user cancels during the rebuild, the progress window is closed
        ' and the export is abandoned.
        If _Flag_RecalculerListe Then
            _oBag.Progression.ModifierProgression1(2, _oLocal.GetText(My.Resources.ID_RES, "_#1669", "Construction de la liste"))
            Grille_Charger(False)
            If _oBag.Progression.ArretDemande Then
                _oBag.Progression.Stop()
                Exit Sub
            End If
        End If

        '-------------
        ' Export De la liste
        '-------------
        gri_Liste.CaptionText = txt_Nom_liste.BoxText
        ' An exception is caught and reported here, which leaves bRes1 False, so the success
        ' message below does not appear after a failure.
        Try
            ' Separators depend on the type: Csv writes ";", Csv2 writes ",", and TSV writes a tab
            ' (Chr(9)). XLSX goes through ExportOpenXML, and any other type returns False with no
            ' message.
            Select Case _Id_TypeExport
                Case eTypeExportFichier.XLSX
                    bRes1 = gri_Liste.ExportOpenXML(oExpFrm.FileName)
                Case eTypeExportFichier.Csv
                    bRes1 = gri_Liste.ExportCSV(oExpFrm.FileName, ";")
                Case eTypeExportFichier.Csv2
                    bRes1 = gri_Liste.ExportCSV(oExpFrm.FileName, ",")
                Case eTypeExportFichier.TSV
                    bRes1 = gri_Liste.ExportCSV(oExpFrm.FileName, Chr(9))
                Case Else
                    bRes1 = False
            End Select
        Catch ex As Exception
            '-------------
            ' KO : on affiche le message correspondant
            '-------------
            MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#1310", "Echec à l'enregistrement du fichier :" & vbCrLf & ex.Message), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Stopping the progress window is guarded with an empty catch so that a failure here
        ' cannot prevent the result message from being shown.
        Try
            _oBag.Progression.Stop()
        Catch
        End Try

        '-----------------
        ' OK : l'export est terminé
        '-----------------
        Application.DoEvents()
        ' DoEvents has just let the form repaint after the progress window closed, before this
        ' modal box opens.
        If bRes1 Then MessageBox.Show(_oBag.Local.GetText(My.Resources.ID_RES, "_#3145", "Le fichier d'export a été créé avec succès."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        '-------------
        ' Destruction de la classe d'export
        '-------------
        oExpFrm = Nothing

    End Sub


#End Region
#Region "Grid Impressions"

    ''' <summary>
    ''' Copies the print options onto gri_Liste and calls InitPrint. Every preview and print path
    ''' calls this first, because PrintPage relies on the state it sets up in the grid.
    ''' </summary>
    Private Sub Grille_Configurer_impression()

        With gri_Liste
            If chk_PageBreak.Checked Then
                ' The page-break field name is read from the Tag of txt_PageBreak, not from its
                ' text. When page breaks are unchecked, the mapping is cleared and break subtotals
                ' are forced off, whatever chk_BreakSumPrinted shows.
                .BreakMappingName = txt_PageBreak.Tag
                .BreakSumPrinted = chk_BreakSumPrinted.Checked
            Else
                .BreakMappingName = ""
                .BreakSumPrinted = False
            End If
            ' The grand total is not tied to the page-break option and can be printed on its own.
            .ReportSumPrinted = chk_ReportSumPrinted.Checked
            .BreakSumText = _oLocal.GetText(My.Resources.ID_RES, "_#0988", "Sous-total")
            .ReportSumText = _oLocal.GetText(My.Resources.ID_RES, "_#0989", "Total général")
            .InitPrint()
        End With

    End Sub

    ''' <summary>
    ''' Runs once for each page the PrintDocument asks for. The order is new page, reset scale and
    ''' margins, footer, fit the scale to the grid's total width and height, title, then the grid
    ''' body. Paragraph 0 is the grid: gri_Liste.PrintPage sets e.HasMorePages itself, and only when
    ''' the grid is finished does the paragraph counter advance.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Init
        _Win_Print.NewPage()
        ' Scale and margins are reset on every page because Ajuster_Echelle_Impression recomputes
        ' the scale right after from the full grid size.
        _Win_Print.Reinitialiser_Echelle_et_Marges(e)

        'footer
        _Win_Print.Imprimer_bas_page(e, False)

        ' Ecart d'échelle
        _Win_Print.Ajuster_Echelle_Impression(e, gri_Liste.AllColumnsWidth, gri_Liste.AllRowsHeight)

        '-------------------
        ' Titre et état
        '-------------------
        _Win_Print.Imprimer_Titre(e, Me.Text)

        'grid - premier paragraphe
        If _Win_Print.Paragraph = 0 Then

            ' PAR DEFAUT : Display the grid
            gri_Liste.PrintPage(e, _Win_Print.PrintScale)

            'check wether we should display the grid besides
            If Not e.HasMorePages Then

                ' Crée un nouveau paragraphe
                _Win_Print.NextParagraph()
                ' The next paragraph starts under the grid's last printed line plus the bottom
                ' line margin. Nothing in this handler prints for paragraphs above 0.
                _Win_Print.Y = gri_Liste.CurrentYPrint + DPPrint_Marge_Bas_Ligne

            End If

        End If

    End Sub

#End Region

#Region "Restriction"

    ''' <summary>
    ''' Events raised while the form is still loading (_FormulaireCharge False) are ignored, so that
    ''' filling the controls does not request a recalculation. After loading, a change requests one
    ''' and re-lays out the restriction controls.
    ''' </summary>
    Private Sub chk_Rest_Apres_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Rest_Apres.CheckedChanged, chk_Rest_Avant.CheckedChanged
        If Not _FormulaireCharge Then Exit Sub

        Formulaire_Demande_Recalcul()
        Options_Agencer_Restriction()

    End Sub

    ''' <summary>
    ''' One handler for the four before/after period and date radios. It follows the same rules as
    ''' the restriction checkboxes.
    ''' </summary>
    Private Sub rad_Rest_xxx_xxx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Rest_Avant_Periode.CheckedChanged, rad_Rest_Apres_Periode.CheckedChanged, rad_Rest_Avant_Date.CheckedChanged, rad_Rest_Apres_Date.CheckedChanged
        If Not _FormulaireCharge Then Exit Sub

        Formulaire_Demande_Recalcul()
        Options_Agencer_Restriction()

    End Sub

    ''' <summary>
    ''' Uses the same load guard and the same recalculation-then-layout order as the other
    ''' restriction handlers.
    ''' </summary>
    Private Sub chk_Rest_Ressource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Rest_Ressource.CheckedChanged
        If Not _FormulaireCharge Then Exit Sub

        Formulaire_Demande_Recalcul()
        Options_Agencer_Restriction()

    End Sub

#End Region
#Region "Uniquement"

    ''' <summary>
    ''' The alert-only option reuses the load guard, then lays out the "Uniquement" group instead of
    ''' the restriction group.
    ''' </summary>
    Private Sub chk_Option_Alerte_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Uniq_Alerte.CheckedChanged
        If Not _FormulaireCharge Then Exit Sub

        Formulaire_Demande_Recalcul()
        Options_Agencer_Uniquement()

    End Sub

#End Region
#Region "Options - Filtres"

    ''' <summary>
    ''' The left button of each filter box opens the field picker with the index matching the
    ''' control number, 0 to 9.
    ''' </summary>
    Private Sub txt_Filtre0_LeftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(0)
    End Sub
    Private Sub txt_Filtre1_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre1.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(1)
    End Sub
    Private Sub txt_Filtre2_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre2.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(2)
    End Sub
    Private Sub txt_Filtre3_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre3.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(3)
    End Sub
    Private Sub txt_Filtre4_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre4.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(4)
    End Sub
    Private Sub txt_Filtre5_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(5)
    End Sub
    Private Sub txt_Filtre6_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre6.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(6)
    End Sub
    Private Sub txt_Filtre7_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre7.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(7)
    End Sub
    Private Sub txt_Filtre8_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre8.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(8)
    End Sub
    Private Sub txt_Filtre9_leftButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre9.LeftButtonClick
        Filtres_Ouvrir_Picker_Champ(9)
    End Sub

    ''' <summary>
    ''' The right button of each filter box opens the value picker for that same filter index.
    ''' </summary>
    Private Sub txt_Filtre0_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(0)
    End Sub
    Private Sub txt_Filtre1_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre1.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(1)
    End Sub
    Private Sub txt_Filtre2_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre2.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(2)
    End Sub
    Private Sub txt_Filtre3_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre3.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(3)
    End Sub
    Private Sub txt_Filtre4_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre4.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(4)
    End Sub
    Private Sub txt_Filtre5_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre5.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(5)
    End Sub
    Private Sub txt_Filtre6_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre6.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(6)
    End Sub
    Private Sub txt_Filtre7_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre7.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(7)
    End Sub
    Private Sub txt_Filtre8_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre8.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(8)
    End Sub
    Private Sub txt_Filtre9_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre9.RightButtonClick
        Filtres_Ouvrir_Picker_Valeur(9)
    End Sub

    ''' <summary>
    ''' These handlers have no parameters, which VB accepts in a Handles clause. The second right
    ''' button clears the value of its own filter box.
    ''' </summary>
    Private Sub btn_RazFiltre0_Click() Handles txt_Filtre0.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre0)
    End Sub
    Private Sub btn_RazFiltre1_Click() Handles txt_Filtre1.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre1)
    End Sub
    Private Sub btn_RazFiltre2_Click() Handles txt_Filtre2.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre2)
    End Sub
    Private Sub btn_RazFiltre3_Click() Handles txt_Filtre3.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre3)
    End Sub
    Private Sub btn_RazFiltre4_Click() Handles txt_Filtre4.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre4)
    End Sub
    Private Sub btn_RazFiltre5_Click() Handles txt_Filtre5.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre5)
    End Sub
    Private Sub btn_RazFiltre6_Click() Handles txt_Filtre6.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre6)
    End Sub
    Private Sub btn_RazFiltre7_Click() Handles txt_Filtre7.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre7)
    End Sub
    Private Sub btn_RazFiltre8_Click() Handles txt_Filtre8.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre8)
    End Sub
    Private Sub btn_RazFiltre9_Click() Handles txt_Filtre9.RightButton2Click
        Filtres_RAZ_Valeur(txt_Filtre9)
    End Sub

    ''' <summary>
    ''' Every filter box ends in this one handler, so a typed or picked value requests a
    ''' recalculation once the box loses focus. The picker handlers above do not request one
    ''' themselves.
    ''' </summary>
    Private Sub txt_FiltreX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filtre0.Validated, txt_Filtre1.Validated, txt_Filtre2.Validated, txt_Filtre3.Validated, txt_Filtre4.Validated, txt_Filtre5.Validated, txt_Filtre6.Validated, txt_Filtre7.Validated, txt_Filtre8.Validated, txt_Filtre9.Validated

        Formulaire_Demande_Recalcul()

    End Sub

#End Region
#Region "Options - Tri"

    ''' <summary>
    ''' The three sort boxes use picker indices 0 to 2 of Options_Ouvrir_Picker_Champ.
    ''' </summary>
    Private Sub txt_Sort0_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Sort0.RightButtonClick
        Options_Ouvrir_Picker_Champ(0)
    End Sub
    Private Sub txt_Sort1_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Sort1.RightButtonClick
        Options_Ouvrir_Picker_Champ(1)
    End Sub
    Private Sub txt_Sort2_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Sort2.RightButtonClick
        Options_Ouvrir_Picker_Champ(2)
    End Sub

#End Region
#Region "Options - Impression"

    ''' <summary>
    ''' The page-break field shares the sort picker and takes index 3, after the three sort slots.
    ''' </summary>
    Private Sub txt_PageBreak_RichtButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PageBreak.RightButtonClick
        Options_Ouvrir_Picker_Champ(3)
    End Sub

    ''' <summary>
    ''' The print controls are laid out first, then a recalculation is requested. This handler has
    ''' no load guard, unlike the restriction handlers.
    ''' </summary>
    Private Sub chk_PageBreak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_PageBreak.CheckedChanged

        ' Agence
        Options_Agencer_Impression()

        ' Recalcul
        Formulaire_Demande_Recalcul()
    End Sub

    ''' <summary>
    ''' Toggling either subtotal or grand-total printing requests a recalculation.
    ''' </summary>
    Private Sub chk_X_SUM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_BreakSumPrinted.CheckedChanged, chk_ReportSumPrinted.CheckedChanged
        Formulaire_Demande_Recalcul()
    End Sub

    ''' <summary>
    ''' Changing any of the three ascending/descending radios requests a recalculation so the new
    ''' order is applied at the next load.
    ''' </summary>
    Private Sub rad_SortAscX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_SortAsc0.CheckedChanged, rad_SortAsc1.CheckedChanged, rad_SortAsc2.CheckedChanged
        Formulaire_Demande_Recalcul()
    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' Reloads the grid unconditionally, whether or not a recalculation is pending.
    ''' </summary>
    Private Sub mnu_ListeAfficher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ListeAfficher.Click
        Grille_Charger(False)
    End Sub

    Private Sub mnu_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Enregistrer.Click
        Formulaire_Saisie_Enregistrer()
    End Sub

    Private Sub mnu_ConfigImpression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ConfigImpression.Click
        _Win_Print.Configurer_Impression()
    End Sub

    ''' <summary>
    ''' Validating the active control first lets a pending edit raise its Validated handler before
    ''' _Flag_RecalculerListe is tested. The list is reloaded only if that flag is set, and the
    ''' print setup is done before the preview opens.
    ''' </summary>
    Private Sub mnu_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Apercu.Click
        f_ValidateActiveControl()
        If _Flag_RecalculerListe Then Grille_Charger(False)
        Grille_Configurer_impression()
        _Win_Print.Ouvrir_Apercu()
    End Sub

    ''' <summary>
    ''' Follows the same order as the preview. Unlike the toolbar print, it does not apply
    ''' _Flag_Landscape to the page settings.
    ''' </summary>
    Private Sub mnu_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Imprimer.Click
        f_ValidateActiveControl()
        If _Flag_RecalculerListe Then Grille_Charger(False)
        Grille_Configurer_impression()
        _Win_Print.Impression_Directe()
    End Sub

    Private Sub mnu_ExportTableur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ExportTableur.Click
        ' The menu export uses the current export type and passes Nothing as the toolstrip item.
        Action_Exporter(_Id_TypeExport, Nothing)
    End Sub

    Private Sub mnu_Quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Quitter.Click
        Me.Close()
    End Sub

#End Region
#Region "Menu Contextuel"

    ''' <summary>
    ''' The context-menu handlers only forward fixed arguments to the Action_Node_* methods.
    ''' </summary>
    Private Sub pop_Tache_Detail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Detail.Click
        Action_Node_Modifier()
    End Sub
    ''' <summary>
    ''' Each marker entry passes its own marker number, 1 to 10.
    ''' </summary>
    Private Sub Pop_Tache_Marqueur_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_1.Click
        Action_Node_Modifier_Marqueur(1)
    End Sub
    Private Sub Pop_Tache_Marqueur_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_2.Click
        Action_Node_Modifier_Marqueur(2)
    End Sub
    Private Sub Pop_Tache_Marqueur_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_3.Click
        Action_Node_Modifier_Marqueur(3)
    End Sub
    Private Sub Pop_Tache_Marqueur_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_4.Click
        Action_Node_Modifier_Marqueur(4)
    End Sub
    Private Sub Pop_Tache_Marqueur_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_5.Click
        Action_Node_Modifier_Marqueur(5)
    End Sub
    Private Sub Pop_Tache_Marqueur_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_6.Click
        Action_Node_Modifier_Marqueur(6)
    End Sub
    Private Sub Pop_Tache_Marqueur_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_7.Click
        Action_Node_Modifier_Marqueur(7)
    End Sub
    Private Sub Pop_Tache_Marqueur_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_8.Click
        Action_Node_Modifier_Marqueur(8)
    End Sub
    Private Sub Pop_Tache_Marqueur_9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_9.Click
        Action_Node_Modifier_Marqueur(9)
    End Sub
    Private Sub Pop_Tache_Marqueur_10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pop_Tache_Marqueur_10.Click
        Action_Node_Modifier_Marqueur(10)
    End Sub

    ''' <summary>
    ''' Planifier passes False and Non_Planifier passes True. Terminer and Verrouiller instead pass
    ''' True for the positive entry.
    ''' </summary>
    Private Sub pop_Tache_Planifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Planifier.Click
        Action_Node_Basculer_Aplanifier(False)
    End Sub
    Private Sub pop_Tache_Non_Planifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Non_Planifier.Click
        Action_Node_Basculer_Aplanifier(True)
    End Sub

    Private Sub pop_Tache_Terminer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Terminer.Click
        Action_Node_Basculer_Termine(True)
    End Sub
    Private Sub pop_Tache_Non_Terminer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Non_Terminer.Click
        Action_Node_Basculer_Termine(False)
    End Sub

    Private Sub pop_Tache_Verrouiller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Verrouiller.Click
        Action_Node_Basculer_Verrou(True)
    End Sub
    Private Sub pop_Tache_Non_Verrouiller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Non_Verrouiller.Click
        Action_Node_Basculer_Verrou(False)
    End Sub

    Private Sub pop_Tache_Deplacer_Vers_Machine_Compatible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Deplacer_Vers_Machine_Compatible.Click

    End Sub

    ''' <summary>
    ''' Duplication takes a shift type and an amount: the same spot is Aucun with 1, one or two
    ''' weeks use Semaine, and 24h or 48h use Heures. The date entry and the "Plusieurs" entries
    ''' pass 0, because the menu fixes no amount for them.
    ''' </summary>
    Private Sub pop_Tache_Dupliquer_Endroit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_Endroit.Click
        Action_Node_Dupliquer(eTypeReport.Aucun, 1)

    End Sub
    Private Sub pop_Tache_Dupliquer_1_Semaine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_1_Semaine.Click
        Action_Node_Dupliquer(eTypeReport.Semaine, 1)

    End Sub
    Private Sub pop_Tache_Dupliquer_2_Semaines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_2_Semaines.Click
        Action_Node_Dupliquer(eTypeReport.Semaine, 2)

    End Sub

    Private Sub pop_Tache_Dupliquer_24h00_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_24h00.Click
        Action_Node_Dupliquer(eTypeReport.Heures, 24)

    End Sub
    Private Sub pop_Tache_Dupliquer_48h00_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_48h00.Click
        Action_Node_Dupliquer(eTypeReport.Heures, 48)

    End Sub

    Private Sub pop_Tache_Dupliquer_Date_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_Date.Click
        Action_Node_Dupliquer(eTypeReport.Date_Heure, 0)

    End Sub
    Private Sub pop_Tache_Dupliquer_Plusieurs_Heures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_Plusieurs_Heures.Click
        Action_Node_Dupliquer(eTypeReport.Heures, 0)

    End Sub
    Private Sub pop_Tache_Dupliquer_Plusieurs_Jours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_Plusieurs_Jours.Click
        Action_Node_Dupliquer(eTypeReport.Jour, 0)

    End Sub
    Private Sub pop_Tache_Dupliquer_Plusieurs_Semaines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Dupliquer_Plusieurs_Semaines.Click
        Action_Node_Dupliquer(eTypeReport.Semaine, 0)

    End Sub

    ''' <summary>
    ''' Postponing uses the same type and amount pairs as duplication, including 0 for the date
    ''' entry and the "Plusieurs" entries. There is no "same place" entry.
    ''' </summary>
    Private Sub pop_Tache_Reporter_1_Semaine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_1_Semaine.Click
        Action_Node_Reporter(eTypeReport.Semaine, 1)

    End Sub
    Private Sub pop_Tache_Reporter_2_Semaines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_2_Semaines.Click
        Action_Node_Reporter(eTypeReport.Semaine, 2)

    End Sub

    Private Sub pop_Tache_Reporter_24h00_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_24h00.Click
        Action_Node_Reporter(eTypeReport.Heures, 24)

    End Sub
    Private Sub pop_Tache_Reporter_48h00_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_48h00.Click
        Action_Node_Reporter(eTypeReport.Heures, 48)

    End Sub

    Private Sub pop_Tache_Reporter_Date_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_Date.Click
        Action_Node_Reporter(eTypeReport.Date_Heure, 0)

    End Sub
    Private Sub pop_Tache_Reporter_Plusieurs_Heures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_Plusieurs_Heures.Click
        Action_Node_Reporter(eTypeReport.Heures, 0)

    End Sub
    Private Sub pop_Tache_Reporter_Plusieurs_Jours_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_Plusieurs_Jours.Click
        Action_Node_Reporter(eTypeReport.Jour, 0)

    End Sub
    Private Sub pop_Tache_Reporter_Plusieurs_Semaines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Reporter_Plusieurs_Semaines.Click
        Action_Node_Reporter(eTypeReport.Semaine, 0)

    End Sub

    ''' <summary>
    ''' Splits the task through Action_Node_Subdiviser.
    ''' </summary>
    Private Sub pop_Tache_Diviser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Diviser.Click
        Action_Node_Subdiviser()

    End Sub

    ''' <summary>
    ''' Deletes a single task through Action_Node_Supprimer_1_Tache.
    ''' </summary>
    Private Sub pop_Tache_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pop_Tache_Supprimer.Click
        Action_Node_Supprimer_1_Tache()

    End Sub

#End Region
#Region "Toolstrip"

    Private Sub btn_ts_Actions_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Enregistrer.Click
        Formulaire_Saisie_Enregistrer()
    End Sub

    ''' <summary>
    ''' Copies _Flag_Landscape into the page settings before the preview, then reads it back
    ''' afterwards. An orientation chosen inside the preview therefore carries over to later toolbar
    ''' previews and prints.
    ''' </summary>
    Private Sub btn_ts_Actions_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Apercu.Click
        f_ValidateActiveControl()
        If _Flag_RecalculerListe Then Grille_Charger(False)
        Grille_Configurer_impression()
        _Win_Print.PageSettings.Landscape = _Flag_Landscape
        _Win_Print.Ouvrir_Apercu()
        _Flag_Landscape = _Win_Print.PageSettings.Landscape
    End Sub

    ''' <summary>
    ''' Applies the stored orientation before printing directly, in the same order as the toolbar
    ''' preview.
    ''' </summary>
    Private Sub btn_ts_Actions_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Imprimer.Click
        f_ValidateActiveControl()
        If _Flag_RecalculerListe Then Grille_Charger(False)
        Grille_Configurer_impression()
        _Win_Print.PageSettings.Landscape = _Flag_Landscape
        _Win_Print.Impression_Directe()
    End Sub

    ''' <summary>
    ''' Validates the active control and then reloads the grid unconditionally.
    ''' </summary>
    Private Sub btn_ts_Actions_Calculer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Calculer.Click
        f_ValidateActiveControl()
        Grille_Charger(False)
    End Sub

    ''' <summary>
    ''' The main part of the split button exports in the current type and passes no item.
    ''' </summary>
    Private Sub btn_ts_Actions_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Export.ButtonClick
        f_ValidateActiveControl()
        Action_Exporter(_Id_TypeExport, Nothing)
    End Sub

    ''' <summary>
    ''' Each dropdown item's Tag holds the export type id, converted with CInt, so a Tag that cannot
    ''' convert to an integer makes CInt throw. The clicked item is passed along with the id.
    ''' </summary>
    Private Sub btn_ts_Actions_Export_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles btn_ts_Actions_Export.DropDownItemClicked
        f_ValidateActiveControl()
        Action_Exporter(CInt(e.ClickedItem.Tag), e.ClickedItem)
    End Sub

    ''' <summary>
    ''' Flips the highlight flag, refreshes the toggle buttons, then reapplies through
    ''' Action_Node_MiseEnEvidence.
    ''' </summary>
    Private Sub btn_MiseEvidence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MettreEnEvidence.Click
        _Flag_MettreEnEvidence = Not _Flag_MettreEnEvidence
        f_Actualise_Boutons_Evidence()
        Action_Node_MiseEnEvidence()

    End Sub

    Private Sub btn_Filtrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filtrer.Click

        ' The filter toggle runs the same refresh and reapply sequence as the highlight toggle.
        _Flag_Filtrer = Not _Flag_Filtrer
        f_Actualise_Boutons_Evidence()
        Action_Node_MiseEnEvidence()

    End Sub

    Private Sub btn_Centrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Centrer.Click

        ' Passes True to Action_Node_SelectionnerTache, as the centring action.
        Action_Node_SelectionnerTache(True)

    End Sub

    Private Sub btn_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Modifier.Click

        ' Does the same as the "Détail" entry of the context menu.
        Action_Node_Modifier()

    End Sub

    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        Me.Close()
    End Sub


#End Region


End Class
