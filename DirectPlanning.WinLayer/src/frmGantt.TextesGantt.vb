' Supplies translated text to the Gantt control: for each text entry the control asks for, the
' handler below picks a string and hands it back through the event arguments. Each named entry is
' mapped to its own resource key, and the key is looked up through the shared _oLocal object,
' whose Language property also gates a few branches. The entries are grouped by where they appear:
' month and day names, task editing popups, the print configuration popup, message boxes, and
' print preview menus. Any entry the handler does not list gets an empty string, while the
' French-only branches leave the text untouched for other languages.
Partial Public Class frmGantt
    Inherits frmMDIRoot

    ''' <summary>
    ''' Runs once per requested entry: eventArgs.ControlIndex says which text is wanted, and
    ''' whatever is left in eventArgs.Text is what the control gets; sender is never read. Each
    ''' branch asks _oLocal.GetText for a key in the ID_RES resource set, passing a French literal
    ''' alongside the key, and turns the Object returned by Clone back into a String with CStr. To
    ''' add an entry, add a Case with a key of its own; if two Cases share a key, both entries
    ''' depend on that one resource.
    ''' </summary>
    Protected Sub obj_gantt_VcTextEntrySupplying(ByVal sender As Object, ByVal eventArgs As NETRONIC.XGantt.VcTextEntrySupplyingEventArgs)

        ' ControlIndex is cast to the enum so the Case labels can use named members. A value that
        ' matches none of them reaches Case Else.
        Select Case CType(eventArgs.ControlIndex, NETRONIC.XGantt.VcTextEntryIndex)
            ' A raw number cast into the enum, so it can match an index that has no named member
            ' here. Select Case takes the first matching Case, so if 2223 equals a named member
            ' listed further down, this branch wins over that one.
            Case CType(2223, NETRONIC.XGantt.VcTextEntryIndex)
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0622", "S").Clone)
            ' Month names use consecutive keys, from _#0623 for January to _#0634 for December,
            ' one key per month.
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_January
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0623", "Janvier").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_February
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0624", "Février").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_March
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0625", "Mars").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_April
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0626", "Avril").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_May
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0627", "Mai").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_June
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0628", "Juin").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_July
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0629", "Juillet").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_August
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0630", "Août").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_September
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0631", "Septembre").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_October
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0632", "Octobre").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_November
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0633", "Novembre").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Month_December
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0634", "Décembre").Clone)

            ' Day names continue on the next keys, from _#0635 for Monday to _#0641 for Sunday.
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Monday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0635", "Lundi").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Tuesday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0636", "Mardi").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Wednesday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0637", "Mercredi").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Thursday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0638", "Jeudi").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Friday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0639", "Vendredi").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Saturday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0640", "Samedi").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Day_Sunday
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0641", "Dimanche").Clone)

                ' Popup
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_MoveTask_Complete
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0642", "Déplacement de tâche").Clone)
            ' The complete and move-only variants of the move popup title use different keys,
            ' _#0642 and _#0643, even though their French literals are the same, so each can be
            ' translated on its own.
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_MoveTask_MoveOnly
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0643", "Déplacement de tâche").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_DefineTask
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0822", "Création de tâche").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_Begin
                ' The Begin and End literals end in a trailing space. Nothing is appended here, so
                ' any spacing a translation needs has to be part of the resource text.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0644", "Début ").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_End
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0645", "Fin ").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_editEndDateToolTip
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0646", "Modifier la date de fin").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_editBeginDateToolTip
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0647", "Modifier la date de début").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_Days
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0648", "Jours").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_Day
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0649", "Jour").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_Duration
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0650", "Durée").Clone)
            ' The height and width scale-size popups share one Case and therefore one key, so both
            ' titles always read the same.
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_ScaleSize_Height, NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_ScaleSize_Width
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0651", "Dimension de l'échelle").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_Delete_Link
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0652", "Supprimer ce lien").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_DuplicateTask
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0653", "Copie de tâche").Clone)

                ' Printing Popup
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Configuration
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0654", "Configuration de l'impression").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Scale
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0655", "Echelle").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_ReduceEnlargeTo
                ' Key _#0656 is used here and again for VcTEdi_Popup_ReduceEnlarge further down.
                ' The two literals differ only by this trailing space, so a change to that key
                ' affects both entries.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0656", "Réduire/Agrandir à ").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_ZoomFactor
                ' The zoom factor entry is only a percent sign, but it still goes through a key,
                ' so a locale can replace it.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0657", "%").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_FitTo
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0658", "Ajuster").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_FitToWidth
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0659", "page(s) en largeur").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_FitToHeight
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0660", "page(s) en hauteur").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Options
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0661", "Options").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_DrawExternalFrame
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0662", "Cadres externes").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_SplitTask
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0663", "Ne pas couper de tâche").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_SuppressVoidPage
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0664", "Supprimer les pages vides").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_AddBreakMarks
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0665", "Ajouter les marques de découpe").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_NumberPage
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0667", "Numéroter les pages").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Comment
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0668", "Commentaire").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_PrintDate
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0669", "Imprimer les dates").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_FitScale
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0670", "Ajuster l'échelle").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Margin
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0671", "Marges").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Top
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0672", "Haut").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Bottom
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0673", "Bas").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Left
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0674", "Gauche").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Right
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0675", "Droite").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Print
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0676", "Impression").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Colored
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0677", "Couleur").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Shades_of_gray
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0678", "Nuances de gris").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Black_white
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0679", "Noir et blanc").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PrintingPopup_Alignment
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0680", "Alignement").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Button_Cancel
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0681", "Annuler").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Button_Apply
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0682", "Appliquer").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_PopupTitle_HorizontalFit
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2752", "Ajuster à l'échelle horizontale").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_Standard
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2217", "Actuel").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_ReduceEnlarge
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0656", "Réduire/Agrandir à").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_RepeatTitlePalette
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2753", "Répéter le titre/tableau/échelle de temps/légende").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_ShowTable
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2218", "Afficher le tableau").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_SameAppear
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2754", "Même apparence que ce qui est affiché à l'écran").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_colTable
                ' The literal shows the column-list format by example, 1-5;7. A translation under
                ' _#2219 should keep that example, because it is how the user learns the format.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2219", "Colonnes du tableau (ex : 1-5;7)").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_ShowDiagram
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2220", "Afficher le diagramme").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_FromDate
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2755", "Date de début :").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_ToDate
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2221", "Date de fin :").Clone)

                ' printing
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_FillSheetWithEmptyMap
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2222", "Remplir les pages avec des espaces").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_PaperOrientationPosition
                ' Replaced only when _oLocal.Language is "fr". For any other language this handler
                ' leaves eventArgs.Text unchanged, which is unlike Case Else, where the text is
                ' cleared. The literal is nine labels joined by '|', running from top-left to
                ' bottom-right, so a translation should keep nine items in that order.
                If _oLocal.Language = "fr" Then
                    eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2842", "Haut gauche|Haut|Haut droite|Gauche|Centrer|Droite|Bas gauche|Bas|Bas droite").Clone)
                End If
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_DrawSheetFoldmarks
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2223", "Afficher les marques de pliage").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Popup_NumberingDirectionAlternatives
                ' Three alternatives joined by '|', so a translation should keep three items in
                ' the same order. Unlike the orientation list above, this entry is replaced for
                ' every language.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2843", "Ligne.Colonne|Colonne.Ligne|Page/Total").Clone)


            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_msgBox_PageDialog
                ' A fixed literal that is not looked up through _oLocal, so this title is
                ' identical in every language.
                eventArgs.Text = "DirectPlanning 2"


                'VcTEdi_Msg_MarginX already translate by the control component
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Msg_MarginOutOfPaperSize_Left
                ' This branch and the three margin branches below it are set only for French; for
                ' other languages eventArgs.Text is left unchanged. Each literal carries one %s
                ' token just before the unit, so a translation under these keys should keep
                ' exactly one %s.
                If _oLocal.Language = "fr" Then
                    eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2756", "La marge de gauche est en dehors des valeurs autorisées. Elle sera donc réduite à %s cm").Clone)
                End If
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Msg_MarginOutOfPaperSize_Top
                If _oLocal.Language = "fr" Then
                    eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2757", "La marge du haut est en dehors des valeurs autorisées. Elle sera donc réduite à %s cm").Clone)
                End If
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Msg_MarginOutOfPaperSize_Right
                If _oLocal.Language = "fr" Then
                    eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2758", "La marge de droite est en dehors des valeurs autorisées. Elle sera donc réduite à %s cm").Clone)
                End If
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Msg_MarginOutOfPaperSize_Bottom
                If _oLocal.Language = "fr" Then
                    eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2759", "La marge du bas est en dehors des valeurs autorisées. Elle sera donc réduite à %s cm").Clone)
                End If
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_Msg_NumberPage_Error_Too_Much_Column_Total_Page
                ' Also French-only. The literal lists settings the user can relax when the layout
                ' cannot be done, and it has no placeholder.
                If _oLocal.Language = "fr" Then
                    eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2760", "Les réglages actuels ne permettent pas d'effectuer la mise en page ! Vous pouvez réduire les marges, le format d'échelle, changer le format de papier, augmenter le nombre de pages ou décocher la répétition de titre et légende").Clone)
                End If


            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_msgBox_PagePosition
                ' The literal carries the numbered placeholders %1, %2 and %3. A translation under
                ' _#2224 should keep all three, and the same applies to _#2761 for the
                ' selected-page message below.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2224", "%1 pages sur %2 lignes et %3 colonnes").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_msgBox_SelectedPage
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2761", "Page %1 sélectionnée (sur la ligne %2, colonne %3)").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_msgBox_NoPrinterInstall
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2762", "L'imprimante n'est pas installée").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_msgBox_PrintImpossible
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#2225", "Impossible d'imprimer pour le moment").Clone)

                ' File
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuFilePageConfiguration
                ' The file menu entries take keys _#0683 and _#0684, which follow straight on from
                ' the printing popup keys.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0683", "Aperçu avant impression").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuFilePrintPreviouWindow
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0684", "Fermer").Clone)

                'vue
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuPrevious
                ' The preview navigation and view menu entries use consecutive keys, from _#0685
                ' to _#0693.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0685", "Précédent").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuNext
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0686", "Suivant").Clone)

            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuView_OnePage
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0687", "Une page").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuView_TwoPage
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0688", "Ajuster à la page").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuPageConfiguration
                ' The Configuration and Printer literals end in a single ellipsis character, not
                ' three dots; translations should match if the look is to stay the same.
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0689", "Configuration…").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuPrinterConfiguration
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0690", "Imprimante…").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuPrint
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0691", "Imprimer").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuFullScreen
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0692", "Voir Tout").Clone)
            Case NETRONIC.XGantt.VcTextEntryIndex.VcTEdi_MenuPrintArea
                eventArgs.Text = CStr(_oLocal.GetText(My.Resources.Resources.ID_RES, "_#0693", "Imprimer la zone").Clone)
            ' Any index not listed above gets an empty string, so a new control entry shows blank
            ' until a Case is added for it. The French-only branches never reach this point,
            ' because a matched Case ends the Select even when its If leaves Text alone.
            Case Else
                eventArgs.Text = String.Empty
        End Select
        Exit Sub

    End Sub

End Class
