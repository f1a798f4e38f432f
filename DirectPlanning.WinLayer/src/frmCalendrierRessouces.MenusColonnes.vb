' Builds and handles the column context menu of the resource calendar grid, where each column
' after the first carries a calendar tag and each row holds a date in its first cell. The menu
' handlers change a calendar's annual template week, delete calendars, and copy and paste whole
' calendars, rows of dates or individual week cells. Copying records the source in both the
' calendar controller and the grid; pasting first checks the destination against that source, then
' writes through the controller. Each change refreshes the affected columns and the detail view,
' and sets the planning refresh flag.
Imports CalreVo
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppData
Imports DirectPlanning.AppLayer
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmCalendrierRessouces
	Inherits System.Windows.Forms.Form

#Region " VARIABLES "

	'LOCALES

#End Region

#Region " FONCTION PROTECTED "

	''' <summary>
	''' Fills the supplied context menu according to the current column selection and the
	''' controller's read-only state. In read-only mode only the "show detail" toggle is added.
	''' </summary>
	Private Sub f_Ajoute_Menu_Colonne(ByRef p_Menu As ContextMenuStrip)

		Dim oSSmenuItem As ToolStripMenuItem
		Dim oSep As ToolStripItem
		Dim intItem As Integer
		Dim blnAjoutSep As Boolean = False

		oSep = Nothing
		' Stays True only while none of the selected columns has an annual template week for the
		' current year. As soon as one column has a code, the flag turns False and the next pass
		' leaves the loop.
		Dim blnLibreSelection As Boolean = True

		If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then
			For Each intItem In Me.gri_Calendrier.CurrentSelectionColumns.Values
				Dim oTagCal As sTagCalendrier = Me.f_getColonneTag(intItem)
				If blnLibreSelection = True Then
					If Me._oCtrlCalendriers.getCodeSemaineAnnuelle(oTagCal.strCodeCal, Me._oAnneeCourante).Trim.Length > 0 Then
						blnLibreSelection = False
					End If
				Else

					Exit For
				End If
			Next
		End If

		If Not Me._oCtrlCalendriers.Lecture_Seule Then

			' The annual-week item gets one sub-item per template week, and each sub-item sends
			' its code through its Tag to the handler.
			oSSmenuItem = p_Menu.Items.Add(Me._oBag.Local.GetText( _
			 My.Resources.ID_RES, "_#3162", _
			"Modifier Semaine Type annuelle"))
			Me.f_Ajoute_Sous_Menu_SemaineType(oSSmenuItem, AddressOf Me.f_Menu_Modifier_Semaine_Type_Annuelle)

			oSSmenuItem = p_Menu.Items.Add(Me._oBag.Local.GetText( _
			My.Resources.ID_RES, "_#3073", _
			"Afficher Détail"), Nothing, AddressOf Me.f_Menu_Afficher_Detail)
			oSSmenuItem.Checked = _blnAfficheDetail

			If Not blnLibreSelection Then
				' The separator is kept in oSep so the paste block below can tell whether a
				' separator already precedes it.
				oSep = p_Menu.Items.Add("-")


				' Both copy entries need exactly one selected column, because copying to other
				' machines relies on a single current copy calendar.
				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn _
				AndAlso Me.gri_Calendrier.CurrentSelectionColumns.Count = 1 Then

					p_Menu.Items.Add(Me._oBag.Local.GetText( _
					My.Resources.ID_RES, "_#3163", _
					"Copier le calendrier"), Nothing, AddressOf Me.f_Menu_Copier_Calendrier)
					blnAjoutSep = True
				End If

				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn _
					AndAlso Me.gri_Calendrier.CurrentSelectionColumns.Count = 1 Then

					p_Menu.Items.Add(Me._oBag.Local.GetText( _
					My.Resources.ID_RES, "_#3164", _
					"Copier calendrier vers machine ..."), Nothing, AddressOf Me.f_Menu_Coller_Calendrier_Machines)
					blnAjoutSep = True
				End If


			End If

			' Paste is offered only when the last copy was a column copy. It is not offered for
			' row or cell copies.
			If Me._oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then

				' A separator goes before Paste only when nothing above added one. This avoids two
				' separators in a row.
				If Not blnAjoutSep AndAlso oSep Is Nothing Then
					p_Menu.Items.Add("-")
				End If
				p_Menu.Items.Add(Me._oBag.Local.GetText( _
				 My.Resources.ID_RES, "_#3165", _
				"Coller le calendrier"), Nothing, AddressOf Me.f_Menu_Coller_Calendrier)
				blnAjoutSep = True
			End If

			If blnAjoutSep Then
				p_Menu.Items.Add("-")
			End If
			p_Menu.Items.Add(Me._oBag.Local.GetText( _
			My.Resources.ID_RES, "_#3166", _
			"Sélectionner toutes les colonnes"), Nothing, AddressOf Me.f_Menu_Select_Colonnes)

			' Delete is shown only when at least one selected column has an annual calendar, since
			' there is nothing to remove otherwise.
			If Not blnLibreSelection Then

				p_Menu.Items.Add("-")

				p_Menu.Items.Add(Me._oBag.Local.GetText( _
				My.Resources.ID_RES, "_#3070", _
				"Supprimer ..."), Nothing, AddressOf Me.f_Menu_Effacer_Contenu_Calendrier)
			End If
		Else
			oSSmenuItem = p_Menu.Items.Add(Me._oBag.Local.GetText( _
			My.Resources.ID_RES, "_#3073", _
			"Afficher Détail"), Nothing, AddressOf Me.f_Menu_Afficher_Detail)
			oSSmenuItem.Checked = _blnAfficheDetail
		End If


	End Sub

	''' <summary>
	''' The template week code travels in the Tag of the clicked sub-item.
	''' </summary>
	Private Sub f_Menu_Modifier_Semaine_Type_Annuelle(ByVal sender As Object, ByVal e As System.EventArgs)

		Dim strCodeSemaine As String = CType(sender, System.Windows.Forms.ToolStripItem).Tag.ToString
		Me.f_Action_Modifie_Semaine_Type_Annuelle(strCodeSemaine)

	End Sub

	''' <summary>
	''' Applies a template week code to every selected calendar column, or deletes those calendars
	''' when the code is "SUPP". An empty code does nothing. Form updates stay suspended throughout,
	''' and every exit path resumes them.
	''' </summary>
	Private Sub f_Action_Modifie_Semaine_Type_Annuelle(ByVal p_strCodeSem As String)

		' When several columns are deleted and the user confirms once, this becomes False so no
		' further prompt is shown for each column.
		Dim blnConfirme As Boolean = True
		Dim oColonne As VSDataGridViewColumn
		Dim oTagCal As sTagCalendrier
		Dim intColonne As Integer
		Dim strMsg As String = String.Empty

		Me.Formulaire_Suspendre(True)

		' "SUPP" is turned into an empty code, and an empty code below means deletion. A code that
		' is blank on entry is a no-op instead.
		If p_strCodeSem = "SUPP" Then
			p_strCodeSem = String.Empty
		ElseIf p_strCodeSem.Trim.Length = 0 Then
			Me.Formulaire_Suspendre(False)
			Exit Sub
		End If

		If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then

			' A single grouped confirmation is asked only for deleting more than one column.
			' Answering No cancels the whole operation.
			If Me.gri_Calendrier.CurrentSelectionColumns.Values.Count > 1 AndAlso p_strCodeSem.Trim.Length = 0 Then
				If MessageBox.Show(Me._oBag.Local.GetText( _
							My.Resources.ID_RES, "_#3114", _
							"Vous allez supprimer les calendriers sélectionnés pour l'année %1.%/" + _
							"Cette action entraine la suppression de l'ensemble des semaines et jours spécifiques.%/" + _
							"Confirmez-vous cette action ?", Me._oAnneeCourante), _
							Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0300", _
							"Confirmation de suppression"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation _
							) = Windows.Forms.DialogResult.Yes Then
					blnConfirme = False
				Else


					Me.Formulaire_Suspendre(False)


					Exit Sub
				End If
			End If

			For Each intColonne In Me.gri_Calendrier.CurrentSelectionColumns.Values

				oColonne = Me.gri_Calendrier.Columns(intColonne)

				' Columns without a tag, such as the date column, are skipped.
				If Not Object.ReferenceEquals(oColonne.Tag, Nothing) Then
					oTagCal = CType(oColonne.Tag, sTagCalendrier)

					If p_strCodeSem.Trim.Length = 0 Then
						If blnConfirme Then
							If MessageBox.Show(Me._oBag.Local.GetText( _
							My.Resources.ID_RES, "_#3114", _
							"Vous allez supprimer le calendrier de %1 pour l'année %2.%/" + _
							"Cette action entraine la suppression de l'ensemble des semaines et jours spécifiques.%/" + _
							"Confirmez-vous cette action ?", _
							Me._oCtrlCalendriers.get_Code_Ressource_Calendrier(oTagCal.strCodeCal) + " - " + Me._oCtrlCalendriers.get_Lib_Ressource_Calendrier(oTagCal.strCodeCal), _
							Me._oAnneeCourante), _
							Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0300", _
							"Confirmation de suppression"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation _
							) = Windows.Forms.DialogResult.No Then

								' Declining for one calendar skips only that column, and the
								' others are still processed.
								Continue For
							End If
						End If

						' A failed deletion is reported at once. A failed assignment is instead
						' gathered into strMsg and shown after the loop.
						If Not Me._oCtrlCalendriers.Efface_Semaine_Annuelle(oTagCal.strCodeCal, Me._oAnneeCourante) Then
							MessageBox.Show(Me._oBag.Local.GetText( _
							My.Resources.ID_RES, "_#3115", _
							"La suppression du calendrier n'est pas possible"))
						Else
							Me.f_Actualise_Colonne(intColonne)
							_blnActualisePlanning = True
						End If
					Else
						If Me._oCtrlCalendriers.set_Semaine_Annuelle(oTagCal.strCodeCal, Me._oAnneeCourante, p_strCodeSem) Then
							' The tag is written back to the column after strCodeSem changes, so
							' later reads of the column see the new code.
							oTagCal.strCodeSem = p_strCodeSem
							oColonne.Tag = oTagCal

							oColonne.HeaderText = Me._oCtrlCalendriers.getLibSemaineAnnuelle(oTagCal.strCodeCal, Me._oAnneeCourante)
							Me.f_Actualise_Colonne(intColonne)
							_blnActualisePlanning = True
						Else
							strMsg += Me._oBag.Local.GetText( _
							My.Resources.ID_RES, "_#3064", _
							"L'ajout de la semaine type annuelle pour %1 a échoué", _
							Me._oCtrlCalendriers.get_Code_Ressource_Calendrier(oTagCal.strCodeCal) + " - " + Me._oCtrlCalendriers.get_Lib_Ressource_Calendrier(oTagCal.strCodeCal)) + Environment.NewLine
						End If
					End If
				End If
			Next
		End If
		' The detail view is refreshed and the form resumed before any warning appears. The user
		' then sees the updated grid behind the message.
		Me.f_Rafraichir_Detail()
		Me.Formulaire_Suspendre(False)
		If strMsg.Trim.Length > 0 Then
			MessageBox.Show(strMsg, _
			Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2193", _
			"Attention"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If

	End Sub

	''' <summary>
	''' Selecting all columns makes every calendar the target of the column commands.
	''' </summary>
	Private Sub f_Menu_Select_Colonnes(ByVal sender As Object, ByVal e As System.EventArgs)
		Me.gri_Calendrier.SelectAllColumns()
	End Sub

	Private Sub f_Menu_Select_Lignes(ByVal sender As Object, ByVal e As System.EventArgs)

		Me.gri_Calendrier.SelectAllRows()

	End Sub

	''' <summary>
	''' The copy entry is only offered with a single column selected, so the controller ends up with
	''' one copy calendar.
	''' </summary>
	Private Sub f_Menu_Copier_Calendrier(ByVal sender As Object, ByVal e As System.EventArgs)

		Me.f_Copier_Selection()

	End Sub

	''' <summary>
	''' Copie de la sélection du calendrier
	''' </summary>
	Private Sub f_Copier_Selection()

		Dim blnCopieOK As Boolean = False
		Dim oColonne As VSDataGridViewColumn
		Dim intColonne As Integer
		Dim intLigne As Integer
		Dim oGest As claAppGestionSemaine
		Dim oSemaine As sCopieSemaine
		Dim oTagCal As sTagCalendrier
		Dim oCell As sDataGridViewCellCoordinate

		' Records the source of the copy in the controller according to the selection type, then
		' lets the grid record its own copy through Copier. The paste checks read both records.
		Select Case Me.gri_Calendrier.CurrentSelectionType

			'COPIE DE COLONNE
			'####################################################################
			Case eDataGridViewTypeSelection.VsDataGridSelectionColumn
				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then
					For Each intColonne In Me.gri_Calendrier.CurrentSelectionColumns.Values
						oColonne = Me.gri_Calendrier.Columns(intColonne)

						If Not Object.ReferenceEquals(oColonne.Tag, Nothing) Then
							oTagCal = CType(oColonne.Tag, sTagCalendrier)
							' Each selected tagged column is registered with the controller as a
							' copied calendar.
							Me._oCtrlCalendriers.Copie_Calendrier(oTagCal.strCodeCal)
						End If
					Next
					Me.gri_Calendrier.Copier()
				End If

				'COPIE DE LIGNES
				'####################################################################
			Case eDataGridViewTypeSelection.VsDataGridSelectionRow
				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionRow Then
					' The date copy only proceeds when the controller accepts the start of a new
					' date list. Each selected row then adds its date.
					If Me._oCtrlCalendriers.Debute_Copie_Dates() Then
						For Each intLigne In Me.gri_Calendrier.CurrentSelectionRows.Values
							Me._oCtrlCalendriers.Add_Copie_Dates(Me.f_getDateLigne(intLigne))
						Next
						Me.gri_Calendrier.Copier()
					End If
				End If

				'COPIE DE CELLULES
				'####################################################################
			Case eDataGridViewTypeSelection.VsDataGridSelectionCell

				oGest = New claAppGestionSemaine(Me._oBag, Me._oPlanning)
				oGest.Lecture_Seule = True

				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionCell Then
					If Me._oCtrlCalendriers.Debute_Semaines() Then
						For Each oCell In Me.gri_Calendrier.CurrentSelectionCells.Values

							' Each selected cell is recorded as a week, using the date of its row
							' and the calendar code of its column.
							oSemaine.dteDateSemaine = Me.f_getDateLigne(oCell.Row)
							oSemaine.strCodeCalendrier = Me.f_getColonneTag(oCell.Column).strCodeCal
							Me._oCtrlCalendriers.Add_Copie_Semaines(oSemaine)
						Next
						Me.gri_Calendrier.Copier()
					End If
				End If

		End Select

		' The paste toolbar button is enabled after any copy attempt, whatever the selection type
		' was.
		Me.tsb_Coller.Enabled = True

	End Sub

	Private Sub f_Menu_Coller_Calendrier(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim oOpt As sOptionsCopie
		' A plain paste uses the default options, unlike the options dialog below.
		oOpt.Defaut()
		Me.f_Coller_Calendrier(oOpt)
	End Sub

	Private Sub f_Menu_Coller_Calendrier_Options(ByVal sender As Object, ByVal e As System.EventArgs)

		Dim frm As New frmOptionsCopie(Me._oBag)
		frm.Formulaire_Configurer(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3062", _
		"Coller avec options ..."), Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3063", _
		"Sélectionnez les éléments à coller :"), Me._OptionsCopieCourante, True, True, True)
		' Options chosen in the dialog are kept in _OptionsCopieCourante, so later pastes,
		' including the paste to machines, reuse them.
		If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
			Me._OptionsCopieCourante = frm.Options
			Me.f_Coller_Calendrier(Me._OptionsCopieCourante)
		End If
		frm.Dispose()
		frm = Nothing

	End Sub

	''' <summary>
	''' Pastes according to what was last copied. Cell and row pastes leave holidays out, while
	''' column pastes keep the default options.
	''' </summary>
	Private Sub f_Coller_Element()
		Dim oOpt As sOptionsCopie
		oOpt.Defaut()

		Select Case Me._oCtrlCalendriers.CurrentCopyType

			Case eDataGridViewTypeSelection.VsDataGridSelectionCell
				oOpt.blnJoursFeries = False
				Me.f_Coller_Cellules(oOpt)

			Case eDataGridViewTypeSelection.VsDataGridSelectionRow
				oOpt.blnJoursFeries = False
				Me.f_Coller_Lignes(oOpt)

			Case eDataGridViewTypeSelection.VsDataGridSelectionColumn
				Me.f_Coller_Calendrier(oOpt)

		End Select

	End Sub

	''' <summary>
	''' Pastes the copied calendar into every selected tagged column for the current year. When the
	''' destination check fails, only an explanatory message is shown and nothing is changed.
	''' </summary>
	Private Sub f_Coller_Calendrier(ByVal p_sOptions As DirectPlanning.AppData.sOptionsCopie)

		Dim oColonne As VSDataGridViewColumn
		Dim intColonne As Integer
		Dim oTagCal As sTagCalendrier

		If Not Me.f_Controle_Destination_Copie() Then
			Me.f_Affiche_MessageCopieImpossible()
		Else

			Me.Formulaire_Suspendre(True)

			If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then
				For Each intColonne In Me.gri_Calendrier.CurrentSelectionColumns.Values
					oColonne = Me.gri_Calendrier.Columns(intColonne)

					If Not Object.ReferenceEquals(oColonne.Tag, Nothing) Then
						oTagCal = CType(oColonne.Tag, sTagCalendrier)

						' A column is refreshed and the planning flag set only when the controller
						' reports a successful paste.
						If Me._oCtrlCalendriers.Coller_Calendrier(oTagCal.strCodeCal, Me._oAnneeCourante, p_sOptions) Then
							Me.f_Actualise_Colonne(intColonne)
							_blnActualisePlanning = True
						End If
					End If
				Next
			End If

			Me.f_Rafraichir_Detail()

			Me.Formulaire_Suspendre(False)
		End If


	End Sub

	''' <summary>Affiche la message informant l'utilisateur que la copie n'est pas
	''' possible - le message étant personnalisé en fonction de l'élement que l'on
	''' souhaite copier</summary>
	Private Sub f_Affiche_MessageCopieImpossible()

		Dim strMessage As String = String.Empty

		' When copy and selection are the same kind, the only failure f_Controle_Destination_Copie
		' can report is an overlap, so an overlap message specific to that kind is shown.
		' Otherwise the kinds do not match.
		If Me._oCtrlCalendriers.CurrentCopyType = Me.gri_Calendrier.CurrentSelectionType Then
			Select Case Me._oCtrlCalendriers.CurrentCopyType

				Case eDataGridViewTypeSelection.VsDataGridSelectionCell
					strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3066", _
					"Impossible d'effectuer la copie des semaines, car une ou plusieurs semaines de destination sont également des semaines copiées.")

				Case eDataGridViewTypeSelection.VsDataGridSelectionColumn
					strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3067", _
					"Impossible d'effectuer la copie du calendrier, car un des calendriers de destination est également celui qui est copié.")

				Case eDataGridViewTypeSelection.VsDataGridSelectionRow
					strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3068", _
					"Impossible d'effectuer la copie des dates, car une ou plusieurs des dates de destination sont également des dates copiées.")
			End Select
		Else
			strMessage = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3167", _
			"Impossible d'effectuer la copie, car  la source et la destination ne sont pas compatibles.")
		End If

		MessageBox.Show(strMessage, _
		Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3069", _
		"Copie impossible"), MessageBoxButtons.OK, MessageBoxIcon.Error)

	End Sub

	''' <summary>
	''' Contrôle le type de destination de la copie
	''' </summary>
	''' <returns>False si la copie n'est pas possible</returns>
	''' <remarks>Par exemple, des semaines ne peuvent pas être copiées si
	''' l'on sélectionne des emplacements de destination comprenant une ou des
	''' semaines concernées par la copie</remarks>
	Private Function f_Controle_Destination_Copie() As Boolean

		' Returns False as soon as the destination conflicts with the source; otherwise it falls
		' through to True.
		Dim blnCopiePossible As Boolean = True
		Dim intColonne, intLigne As Integer
		Dim intSourceColonne, intSourceLigne As Integer
		Dim intDestColonne, intDestLigne As Integer
		Dim oSourceItem, oDestItem As VsDataGridViewCopyElement
		Dim oTagCal As sTagCalendrier

		Select Case Me._oCtrlCalendriers.CurrentCopyType

			'COPIE DE CELLULES
			'#########################################################
			Case eDataGridViewTypeSelection.VsDataGridSelectionCell

				' For cell copies the destination origin is the current cell location, and the
				' source origin comes from the grid's pending copy.
				intDestColonne = Me._intCurrentColumnLocation
				intDestLigne = Me._intCurrentRowLocation

				intSourceColonne = Me.gri_Calendrier.GetCopieEnCours.OriginColumn
				intSourceLigne = Me.gri_Calendrier.GetCopieEnCours.OriginRow

				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionCell Then

					' Every source cell is compared with every destination cell, where both are
					' built as origin plus the element's offset. For example, a source origin of
					' column 3, row 5 with offsets (0,0) and (1,0) covers cells (3,5) and (4,5). A
					' destination at column 4, row 5 covers (4,5) and (5,5), so they overlap at
					' (4,5) and the check fails.
					For Each oSourceItem In Me.gri_Calendrier.GetCopieEnCours

						intColonne = intSourceColonne + oSourceItem.Decalage_Reference_X
						intLigne = intSourceLigne + oSourceItem.Decalage_Reference_Y

						For Each oDestItem In Me.gri_Calendrier.GetCopieEnCours

							If (intDestColonne + oDestItem.Decalage_Reference_X) = intColonne _
							AndAlso intLigne = (intDestLigne + oDestItem.Decalage_Reference_Y) Then
								Return False
							End If
						Next
					Next
				Else

					Return False
				End If

				'COPIE DE COLONNES
				'#########################################################
			Case eDataGridViewTypeSelection.VsDataGridSelectionColumn
				' A column paste is refused when a selected column is the copied calendar itself.
				' With no selection at all the check passes, and any other selection kind is
				' refused.
				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then
					If Me._oCtrlCalendriers.CurrentCopyType = eDataGridViewTypeSelection.VsDataGridSelectionColumn Then
						For Each intColonne In Me.gri_Calendrier.CurrentSelectionColumns.Values
							oTagCal = Me.f_getColonneTag(intColonne)
							If oTagCal.strCodeCal = Me._oCtrlCalendriers.CurrentCopyCalendar Then
								Return False
							End If
						Next
					Else
						Return False
					End If
				ElseIf Me.gri_Calendrier.CurrentSelectionType <> eDataGridViewTypeSelection.VsDataGridSelectionNone Then

					Return False
				End If

				'COPIE DE LIGNES
				'#########################################################
			Case eDataGridViewTypeSelection.VsDataGridSelectionRow

				If Me.gri_Calendrier.CurrentSelectionType = eDataGridViewTypeSelection.VsDataGridSelectionRow Then
					' The destination rows start at the top selected row and span as many rows as
					' there are copied dates. For example, with dates copied from rows 10 and 11
					' and a paste starting at row 11, the date on row 11 matches a copied date, so
					' the check fails.
					intLigne = Me.f_getTopCellCurrentSelection.Row
					Dim i As Integer
					Dim dteDate As Date
					For i = 0 To Me._oCtrlCalendriers.CurrentCopyDates.Count - 1
						For Each dteDate In Me._oCtrlCalendriers.CurrentCopyDates
							If Me.f_getDateLigne(intLigne + i) = dteDate Then
								Return False
							End If
						Next
					Next
				Else

					Return False
				End If

		End Select

		Return blnCopiePossible

	End Function

	''' <summary>
	''' Copies the current selection first, so the controller knows the source calendar, and then
	''' asks which machines should receive it. The source machine is excluded from the list.
	''' </summary>
	Private Sub f_Menu_Coller_Calendrier_Machines(ByVal sender As Object, ByVal e As System.EventArgs)

		Dim frm As New frmSelectionMachine(Me._oBag, Me._oPlanning)

		Me.f_Copier_Selection()

		frm.PreSelection = False
		frm.AddMachineExclue(Me._oCtrlCalendriers.get_Code_Ressource_Calendrier(Me._oCtrlCalendriers.CurrentCopyCalendar))
		frm.Titre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3207", "Coller vers les calendrier suivants :")
		frm.Formulaire_Configurer()
		frm.StartPosition = FormStartPosition.CenterParent
		If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

			Dim strCodeRes As String
			Dim intColonne As Integer
			Dim oTagCal As sTagCalendrier
			Dim intY As Integer
			Dim oTagCalY As sTagCalendrier

			' The grid selection is rebuilt from the dialog's answer, because f_Coller_Calendrier
			' pastes into the selected columns.
			Me.gri_Calendrier.ClearSelection()

			If Not frm.Toutes_Machines Then

				For Each strCodeRes In frm.Selection
					For intColonne = 0 To Me.gri_Calendrier.Columns.Count - 1
						oTagCal = Me.f_getColonneTag(intColonne)
						If oTagCal.strCodeRes = strCodeRes Then
							Me.gri_Calendrier.ColumnSelectionAdd(intColonne)
						End If
					Next

				Next

			Else
				For intY = 0 To Me.gri_Calendrier.Columns.Count - 1
					oTagCalY = Me.f_getColonneTag(intY)
					' With "all machines", every tagged column except the source calendar is
					' selected, since pasting onto the source would fail the destination check.
					If oTagCalY.strCodeCal <> String.Empty AndAlso oTagCalY.strCodeCal <> Me._oCtrlCalendriers.CurrentCopyCalendar Then
						Me.gri_Calendrier.ColumnSelectionAdd(intY)
					End If
				Next
			End If

			' The paste uses the options last chosen in the options dialog.
			Me.f_Coller_Calendrier(Me._OptionsCopieCourante)

		End If

		frm.Dispose()
		frm = Nothing

	End Sub

	Private Sub f_Menu_Effacer_Contenu_Calendrier(ByVal sender As Object, ByVal e As System.EventArgs)
		Me.f_Efface_Contenu()
	End Sub

	''' <summary>
	''' Returns the calendar tag of a column, or a tag with empty codes when the column is out of
	''' range or untagged. Column 0 always yields the empty tag.
	''' </summary>
	Private Function f_getColonneTag(ByVal p_intColonne As Integer) As sTagCalendrier

		Dim oTag As sTagCalendrier
		oTag.strCodeCal = String.Empty
		oTag.strCodeRes = String.Empty
		oTag.strCodeSem = String.Empty

		If p_intColonne > 0 AndAlso p_intColonne < Me.gri_Calendrier.Columns.Count Then
			If Not Object.ReferenceEquals(Me.gri_Calendrier.Columns(p_intColonne).Tag, Nothing) Then
				oTag = CType(Me.gri_Calendrier.Columns(p_intColonne).Tag, sTagCalendrier)
			End If
		End If

		Return oTag

	End Function

	''' <summary>
	''' Reads the date stored in the first cell of a row. An out-of-range index yields
	''' Date.MinValue.
	''' </summary>
	Private Function f_getDateLigne(ByVal p_intLigne As Integer) As Date

		Dim dteDate As Date = Date.MinValue

		If p_intLigne >= 0 AndAlso p_intLigne < Me.gri_Calendrier.Rows.Count Then
			dteDate = CType(Me.gri_Calendrier.Rows(p_intLigne).Cells(0).Value, Date)
		End If

		Return dteDate

	End Function

	''' <summary>
	''' Performs a linear search over the rows and returns the first row whose date matches, or -1
	''' when no row matches.
	''' </summary>
	Private Function f_getLigneDate(ByVal p_Date As Date) As Integer

		Dim i As Integer = 0
		For i = 0 To Me.gri_Calendrier.Rows.Count - 1
			If f_getDateLigne(i) = p_Date Then
				Return i
			End If
		Next

		Return -1

	End Function

	''' <summary>
	''' Returns the first column whose tag holds the given calendar code. When no column matches,
	''' the loop runs to its end and the result equals Columns.Count.
	''' </summary>
	Private Function f_getCalColonne(ByVal p_strCodeCalendrier As String) As Integer

		Dim oTagCalColonne As sTagCalendrier
		Dim intColonne As Integer

		For intColonne = 0 To Me.gri_Calendrier.Columns.Count - 1
			oTagCalColonne = Me.f_getColonneTag(intColonne)
			If oTagCalColonne.strCodeCal = p_strCodeCalendrier Then
				Return intColonne
			End If
		Next

		Return intColonne

	End Function

#End Region

End Class
