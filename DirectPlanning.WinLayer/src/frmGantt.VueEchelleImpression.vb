' Handles the Gantt form's view, filter, time-scale, navigation and print actions. Highlight
' clearing and filtering mark nodes on the chart and apply the chart's marked-nodes filter. The
' shared `_NodeColMarked` selection, read through f_Donne_Position_Affichage, decides whether
' scale changes re-anchor on the screen start or on the earliest marked task. Most actions freeze
' the form only when it is not already frozen, and unfreeze only if they froze it. Most actions
' end by pushing `_oFormStatus` back to the main form's menus.
Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer

Partial Public Class frmGantt
	Inherits WinLayer.frmMDIRoot

	''' =====================================================================
	''' Déclaration des attributs
	''' =====================================================================

	#Region "Attributs"

	#End Region 'Attributs


	''' =====================================================================
	''' Définition des procédures et fonctions
	''' =====================================================================

	''' <summary>
	''' Efface toute la mise en évidence
	''' </summary>
	Public Sub Action_Efface_Mise_En_Evidence()
		' Set only when this call froze the form, so a caller that already froze it keeps control
		' of unfreezing.
		Dim lbln_UniquementVisible As Boolean = False

		If _frmMain.Evidence Is Nothing Then
			Return
		End If
		' When highlighting is active but the current list is empty and a quick-search key type is
		' set, there is nothing to undo, so the method stops here.
		If _frmMain.Evidence.Statut <> eStatutEvidence.Aucun Then
			If _lstMiseEnEvidenceCourante Is Nothing OrElse _lstMiseEnEvidenceCourante.Count = 0 Then
				If _frmMain.Evidence.TypeCleCourante <> eTypesCriteresRapides.Aucun Then
					Return
				End If
			End If
		End If
		If Not _blnFormulaire_Geler Then
			Formulaire_Geler_Application(True)
			lbln_UniquementVisible = True
		End If

		' The colorization field name is "COD_" followed by the colour choice selected in the main
		' form, so recolouring follows the active colour setting.
		Dim lstr_NameFieldColorization As New claStrDonnee("COD_" & _frmMain.rcbAffichage_Couleur.Selected_Value)
		fa_gantt_Coloriser(lstr_NameFieldColorization, True, False)
		' Markers are rebuilt only for nodes whose ID matches a task row; other nodes are left as
		' they are.
		For Each Node As Object In _obj_Gantt.NodeCollection
			Dim Row_Tache As dsTache1.TACHERow = _oPlanning.dsTache.TACHE.FindByID_TACHE(Node.ID)
			If Row_Tache IsNot Nothing Then
				Node_SetMarqueurs(Node, Row_Tache)
				Node.Update()
			End If
		Next
		_lstMiseEnEvidenceCourante = Nothing
		' Once highlighting is cleared, an active filter is re-applied with the evidence's current
		' list so the visible set stays consistent.
		If _frmMain.Evidence.Filter Then
			Action_Filtrer(_frmMain.Evidence.Filter, _frmMain.Evidence.Liste_Courante)
		End If
		If lbln_UniquementVisible Then
			Formulaire_Geler_Application(False)
		End If
	End Sub

	''' <summary>
	''' Filtrage du gantt suivant une sélection
	''' </summary>
	Public Sub Action_Filtrer(ByVal p_Filtre As Boolean, ByVal p_ListAffiche As SortedSet(Of claItemEvidence))
		' Does nothing until the form has finished loading.
		If Not _Formulaire_Charge Then
			Return
		End If
		Dim lbln_UniquementVisible As Boolean
		If Not _blnFormulaire_Geler Then
			Formulaire_Geler_Application(True)
			lbln_UniquementVisible = True
		End If


		' The task selection is captured before nodes are unmarked and restored at the end, after
		' the form is unfrozen.
		Dim lbln_Node_select As List(Of Integer) = GetListeTacheSelectionnee()
		_obj_Gantt.ActiveNodeFilter = Nothing
		For Each lobj_node As VcNode In _obj_Gantt.NodeCollection
			lobj_node.Marked = False
		Next

		' With a filter and a list, only the listed tasks are marked and shown. Missing node IDs
		' are skipped.
		If p_Filtre AndAlso p_ListAffiche IsNot Nothing Then
			Dim Node As VcNode
			Dim lobj_ItemEvidence As claItemEvidence
			For Each lobj_ItemEvidence In p_ListAffiche
				Node = _obj_Gantt.GetNodeByID(lobj_ItemEvidence.Id_Tache)
				If Node IsNot Nothing Then
					Node.Marked = True
				End If
			Next
			_obj_Gantt.ActiveNodeFilter = _obj_Gantt.FilterCollection.MarkedNodesFilter
		Else
			' Without a filter, every node in `_NodeOrder` that Node_Valide accepts is marked, so
			' the marked set matches the normal display.
			_obj_Gantt.ActiveNodeFilter = Nothing
			Dim l_Node As VcNode
			Dim lID As Integer
			For Each lID In _NodeOrder
				l_Node = _obj_Gantt.GetNodeByID(lID)
				If CBool(Node_Valide(l_Node)) Then
					l_Node.Marked = True
					l_Node.Update()
				End If
			Next
		End If
		' The marked set is turned into a sub-diagram only when the form status asks for
		' filtering.
		If _oFormStatus.Filtrer Then
			fa_Gantt_SousDiagramme()
		End If
		If lbln_UniquementVisible Then
			Formulaire_Geler_Application(False)
		End If
		SetListeTacheSelectionnee(lbln_Node_select, False)
	End Sub

	''' <summary>
	''' Met le diagramme suivant un filtrage donné
	''' </summary>
	Public Sub fa_Gantt_SousDiagramme()
		' Le filtrage
		Dim _nod_Col As VcNodeCollection = _obj_Gantt.NodeCollection
		' Narrows the collection to marked nodes, so Count below is the number of marked nodes.
		_nod_Col.SelectNodes(VcSelectionType.vcMarked)

		If _nod_Col.Count > 0 Then
			_obj_Gantt.ActiveNodeFilter = _obj_Gantt.FilterCollection.MarkedNodesFilter
			' The first field of the "Collapsed_2" table format gets one background colour while
			' the filter is on, and another colour when the filter is removed.
			_obj_Gantt.LeftTable.TableFormatCollection.FormatByName("Collapsed_2").FormatField(0).BackgroundColor = Color.FromArgb(255, 255, 216, 176)
		Else
			' With no marked nodes, the filter and colour are reset only if a filter is currently
			' active.
			If _obj_Gantt.ActiveNodeFilter IsNot Nothing Then
				_obj_Gantt.ActiveNodeFilter = Nothing
				_obj_Gantt.LeftTable.TableFormatCollection.FormatByName("Collapsed_2").FormatField(0).BackgroundColor = Color.FromArgb(255, 255, 255, 192)
			End If
		End If

	End Sub

	''' <summary>
	''' Afficher les liens connexes d'une tâche
	''' </summary>
	Public Sub Action_Afficher_LiensDirects(ByVal p_afficher As Boolean)

		' The flag is stored before the links of the current node are redrawn and before the menu
		' is synced.
		_oFormStatus.AffichageLiensDirects = p_afficher

		Liens_Afficher_Connexes_Tache(_NodeCurr)

		_frmMain.Configuration_Menu_Affichage_Options(_oFormStatus)
	End Sub

	''' <summary>
	''' Afficher les alertes
	''' </summary>
	Public Sub Action_Afficher_Alerte(ByVal p_afficher As Boolean)
		Dim lobj_Layer As VcLayer = _obj_Gantt.LayerCollection.LayerByName(NOM_LAYER_ALERTE)
		_oFormStatus.AffichageAlerte = p_afficher
		' The alert layer is visible only when both the active display record's alert flag and the
		' user's choice are true.
		lobj_Layer.Visible = _oFormStatus.AffichageActif.Enregistrement.FLAG_AFFICHE_ALERTE And _oFormStatus.AffichageAlerte
		_frmMain.Configuration_Menu_Affichage_Options(_oFormStatus)
	End Sub

	''' <summary>
	''' Afficher la vue globale
	''' </summary>
	Public Sub Action_Afficher_VueGlobale(ByVal p_afficher As Boolean)

		' Removing before adding leaves exactly one subscription, however many times this is
		' called.
		RemoveHandler _obj_Gantt.VcWorldViewClosed, AddressOf XGantt_WorldView_Close
		AddHandler _obj_Gantt.VcWorldViewClosed, AddressOf XGantt_WorldView_Close

		If p_afficher Then
			' Places the overview window 800 wide and 150 high inside the chart's top-right corner
			' on screen. It sits 1 pixel below the top and 10 pixels from the right edge.
			_obj_Gantt.WorldView.Top = _obj_Gantt.RectangleToScreen(_obj_Gantt.ClientRectangle).Top + 1
			_obj_Gantt.WorldView.Left = _obj_Gantt.RectangleToScreen(_obj_Gantt.ClientRectangle).Right - 800 - 10
			_obj_Gantt.WorldView.Height = 150
			_obj_Gantt.WorldView.Width = 800
		End If
		_obj_Gantt.WorldView.Visible = p_afficher
		_obj_Gantt.WorldView.ScrollBarMode = VcWorldViewScrollBarMode.vcWVScrollBarsOn
		_oFormStatus.AffichageVueGlobale = p_afficher
		_frmMain.Configuration_Menu_Affichage_Options(_oFormStatus)

	End Sub
	''' <summary>
	''' Closing the overview window routes through the same action, so the status flag and menu
	''' follow the window state.
	''' </summary>
	Private Sub XGantt_WorldView_Close(ByVal sender As Object, ByVal e As VcWorldViewClosedEventArgs)
		Action_Afficher_VueGlobale(False)
	End Sub

	''' <summary>
	''' Afficher les grilles
	''' </summary>
	Public Sub Action_Afficher_Grille(ByVal p_afficher As Boolean)
		For Each Ts As VcTimeScale In _obj_Gantt.TimeScaleCollection
			' The "Months" scale is skipped; every other scale has the first date-line grid of its
			' first section toggled.
			If Ts.Name <> "Months" Then
				Ts.Section(0).DateLineGrid(0).Visible = p_afficher
			End If
		Next
	End Sub

	''' <summary>
	''' Changer l'échelle de temps
	''' </summary>
	Public Sub Action_Changer_EchelleTemps(ByVal p_NumEchelle As Integer, Optional ByVal p_DateDeb As Date = #12:00:00 AM#, Optional ByVal p_DateFin As Date = #12:00:00 AM#)
		Dim lstr_NomTemps As String = ""
		Dim llon_Nb_Jours As Long
		Dim Node_Sel_Pos As VcNode = Nothing
		Dim lint_NbJou As Integer
		Dim ltemp_DateLibre As Date
		Dim ltemp_DateFin As Date
		Dim lint_Position_Affichage As Integer
		Dim ldat_DateDepart As Date
		Dim lbln_Changer_Retour As Boolean = True
		Dim lbln_ChgtEchelle As Boolean = False

		_obj_Gantt.GetCurrentViewDates(ldat_DateDepart, ltemp_DateFin)

		' A visible start on or before 1 Jan 1970 makes the method return without changing
		' anything.
		If ldat_DateDepart <= #12/31/1899# OrElse ldat_DateDepart <= #1/1/1970# Then
			Return
		End If

		lint_NbJou = _CalendrierEchelle.CalcDuration(ldat_DateDepart, ltemp_DateFin)

		' Fills ltemp_DateLibre and Node_Sel_Pos with the anchor date and node. Returns 0 when
		' nothing is marked, 1 for one marked node and 2 for several.
		lint_Position_Affichage = f_Donne_Position_Affichage(ltemp_DateLibre, Node_Sel_Pos)

		' The view needs repositioning even without a scale switch when its start or end lies
		' outside the time-scale range.
		If ldat_DateDepart < _obj_Gantt.TimeScaleStart OrElse ldat_DateDepart > _obj_Gantt.TimeScaleEnd Then
			lbln_ChgtEchelle = True
		End If
		If ltemp_DateFin < _obj_Gantt.TimeScaleStart OrElse ltemp_DateFin > _obj_Gantt.TimeScaleEnd Then
			lbln_ChgtEchelle = True
		End If

		' Explicit dates are honoured only when no task is marked. They are clamped to the
		' time-scale range before use.
		If p_DateDeb <> #12:00:00 AM# AndAlso lint_Position_Affichage = 0 Then
			If p_DateDeb < _obj_Gantt.TimeScaleStart Then
				p_DateDeb = _obj_Gantt.TimeScaleStart
			End If
			ltemp_DateLibre = p_DateDeb
			ldat_DateDepart = p_DateDeb
		End If

		If p_DateFin <> #12:00:00 AM# AndAlso lint_Position_Affichage = 0 Then
			If p_DateFin > _obj_Gantt.TimeScaleEnd Then
				p_DateFin = _obj_Gantt.TimeScaleEnd
			End If
			ltemp_DateFin = p_DateFin
		End If

		Select Case p_NumEchelle
			Case 1
				lstr_NomTemps = "Minutes"
			Case 2
				lstr_NomTemps = "Hours"
			Case 3
				lstr_NomTemps = "Days"
			Case 4
				lstr_NomTemps = "Weeks"
			Case 5
				lstr_NomTemps = "Months"
			Case 6
				' Scale 6 picks a scale from the day span between the two dates, after any
				' clamping above. For example, a span of 0 or 1 day gives Minutes, 2 gives Hours,
				' 3–4 Days, 5–14 Weeks and 15–28 Months. Over 28 days leaves the scale unchanged.
				' With default dates the span is 0, so Minutes is chosen.
				llon_Nb_Jours = DateDiff(DateInterval.Day, p_DateDeb, p_DateFin)
				Select Case llon_Nb_Jours
					Case Is <= 1
						lstr_NomTemps = "Minutes"
					Case 2
						lstr_NomTemps = "Hours"
					Case 3 To 4
						lstr_NomTemps = "Days"
					Case Is <= 14
						lstr_NomTemps = "Weeks"
					Case Is <= 28
						lstr_NomTemps = "Months"
					Case Else
						lbln_Changer_Retour = False
				End Select
		End Select

		' Values outside 1–6 change nothing past this point.
		If p_NumEchelle > 0 AndAlso p_NumEchelle <= 6 Then
			If p_NumEchelle < 6 Then
				With _obj_Gantt.TimeScaleCollection
					If .Active.Name <> lstr_NomTemps Then
						.Active = .TimeScaleByName(lstr_NomTemps)
						f_Positionne_Affichage(lint_Position_Affichage, ldat_DateDepart, Node_Sel_Pos)
						Me.Focus()
					ElseIf .Active.Name = lstr_NomTemps Then
						If lbln_ChgtEchelle Then
							f_Positionne_Affichage(lint_Position_Affichage, ldat_DateDepart, Node_Sel_Pos)
							Me.Focus()
						End If
					End If
					' Unit widths are stored per scale in Echelle_TabTaille, indexed 0–4 for
					' scales 1–5. Scale 6 does not touch them.
					If .Active.Section(0).UnitWidth <> _oFormStatus.Echelle_TabTaille(p_NumEchelle - 1) Then
						.Active.Section(0).UnitWidth = _oFormStatus.Echelle_TabTaille(p_NumEchelle - 1)
					End If
				End With

			ElseIf lbln_Changer_Retour Then
				With _obj_Gantt.TimeScaleCollection
					.Active = .TimeScaleByName(lstr_NomTemps)
				End With
			End If

			' With no marked task, the view re-anchors on the start date. Otherwise the view dates
			' and duration are re-read after the scale change, and the screen moves to the
			' earliest marked task with a 0.2 adjustment.
			If lint_Position_Affichage = 0 Then
				f_Positionne_Affichage(lint_Position_Affichage, ldat_DateDepart, Node_Sel_Pos)
			Else
				_obj_Gantt.GetCurrentViewDates(ldat_DateDepart, ltemp_DateFin)
				lint_NbJou = _CalendrierEchelle.CalcDuration(ldat_DateDepart, ltemp_DateFin)
				Aller_Positionne_Ecran(ldat_DateDepart, ltemp_DateLibre, lint_NbJou, 0.2, True)
			End If
			If _Formulaire_Charge Then 'Pour eviter le pb du premier affichage : selection de l'echelle non affiché dans le Menu echelle
				_oFormStatus.Num_Echelle_Temps = p_NumEchelle
				_frmMain.Configuration_Menu_Echelle(_oFormStatus)
			End If
		End If

	End Sub

	''' <summary>
	''' Donne la zone d'affichage :
	''' 0 : quand aucune tâche sélectionnée
	''' 1 : quand une tâche sélectionnée
	''' 2 : quand plusieurs tâches sont sélectionnés
	''' </summary>
	Protected Function f_Donne_Position_Affichage(ByRef p_DateDepart As Date, ByRef p_Node As VcNode) As Integer
		' The result is returned by value, and the anchor date and node through the ByRef
		' parameters.
		Dim l_Node As VcNode
		Dim lnode_Sel_Pos As VcNode = Nothing
		Dim ltemp_Date As Date
		Dim ltemp_DateFin As Date
		Dim lstr_IDResp As String = String.Empty
		Dim lstr_IDSecu As String = String.Empty
		Dim lint_Tab_Pos As Integer = 0

		' `_NodeColMarked` is a shared field, left holding the marked-node selection after this
		' call.
		_NodeColMarked = _obj_Gantt.NodeCollection
		_NodeColMarked.SelectNodes(VcSelectionType.vcMarked)
		If _NodeColMarked IsNot Nothing Then
			Select Case _NodeColMarked.Count
				Case 0
					lint_Tab_Pos = 0
					_obj_Gantt.GetCurrentViewDates(ltemp_Date, ltemp_DateFin)
				Case 1
					lint_Tab_Pos = 1
					l_Node = _NodeColMarked.FirstNode
					' Field 1 of a node is read as its date. With several marked nodes, the
					' earliest one wins. For example, marked dates of 3 March and 1 March give 2,
					' the 1 March date and its node.
					ltemp_Date = CType(l_Node.DataField(1), Date)
					lnode_Sel_Pos = l_Node
				Case Else
					lint_Tab_Pos = 2
					ltemp_Date = Date.MaxValue
					For Each l_Node In _NodeColMarked
						If ltemp_Date > l_Node.DataField(1) Then
							ltemp_Date = CType(l_Node.DataField(1), Date)
							lnode_Sel_Pos = l_Node
						End If
					Next
			End Select
		Else
			lint_Tab_Pos = 0
			_obj_Gantt.GetCurrentViewDates(ltemp_Date, ltemp_DateFin)
		End If
		p_DateDepart = ltemp_Date
		p_Node = lnode_Sel_Pos
		Return lint_Tab_Pos
	End Function

	''' <summary>
	''' Positionne le gantt à l'endroit donné par le menu affichage
	''' </summary>
	''' <param name="p_typePosition">
	''' Le type de position suivant le besoin
	''' </param>
	Protected Sub f_Positionne_Affichage(ByVal p_typePosition As Integer, ByVal p_DateDepart As Date, ByRef p_Node As VcNode)
		Dim ltemp_DateFin As Date
		Dim ltemp_Date As Date
		Dim lint_NbJou As Integer
		_obj_Gantt.GetCurrentViewDates(ltemp_Date, ltemp_DateFin)
		' Without a calendar, the duration stays 0.
		If _CalendrierEchelle IsNot Nothing Then
			lint_NbJou = _CalendrierEchelle.CalcDuration(ltemp_Date, ltemp_DateFin)
		End If
		Select Case p_typePosition
			' Type 0 moves to the given date with no adjustment.
			Case 0 'Au debut de l'ecran
				Aller_Positionne_Ecran(ltemp_Date, p_DateDepart, lint_NbJou, 0.0, True)
			Case 1, 2 'A la tâche
				' For types 1 and 2, the view moves horizontally only when the date is outside the
				' visible window. The node is then scrolled into view vertically if Node_Valide
				' accepts it. Other types do nothing.
				If p_DateDepart < ltemp_Date OrElse p_DateDepart > ltemp_DateFin Then
					Aller_Positionne_Ecran(ltemp_Date, p_DateDepart, lint_NbJou, 0.2, True)
				End If
				If p_Node IsNot Nothing AndAlso CBool(Node_Valide(p_Node)) Then
					_obj_Gantt.ScrollToNode(p_Node, VcVerticalAlignment.vcGANTTDefaultAlign)
				End If
		End Select
	End Sub

	''' <summary>
	''' Condenser / decondenser les jours non ouvré
	''' </summary>
	Public Sub Action_Condenser_EchelleTemps(ByVal p_Condenser As Boolean)
		Dim ltemp_DateFin As Date
		Dim ltemp_DebutAffich As Date
		Dim ltemp_DateLibre As Date
		Dim ltemp_DebutAffich_New As Date
		Dim lnode_Sel_Pos As VcNode = Nothing
		Dim ltemp_NbJou As Integer
		Dim lint_Position_Affichage As Integer

		' Does nothing when the first section is already in the requested condensed state.
		If _obj_Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed = p_Condenser Then
			Exit Sub
		End If
		' The anchor and visible start are captured before the scale changes, because collapsing
		' non-working intervals shifts the view dates.
		lint_Position_Affichage = f_Donne_Position_Affichage(ltemp_DateLibre, lnode_Sel_Pos)

		' Récuperation des dates courantes
		_obj_Gantt.GetCurrentViewDates(ltemp_DebutAffich, ltemp_DateFin)
		Xgantt_Update_EchelleTemps(p_Condenser)
		_obj_Gantt.TimeScaleCollection.Active.Section(0).NonWorkIntervalsCollapsed = p_Condenser

		' Positionnement sur la bonne date, suivant l'échelle choisi
		_obj_Gantt.GetCurrentViewDates(ltemp_DebutAffich_New, ltemp_DateFin)
		' The duration is measured on the new view so the later move uses the condensed or
		' expanded width.
		ltemp_NbJou = _CalendrierEchelle.CalcDuration(ltemp_DebutAffich_New, ltemp_DateFin)
		' Sauvegarde du format condenser
		If _Formulaire_Charge Then 'Pour eviter le pb du premier affichage : selection de l'echelle non affiché dans le Menu echelle
			_oFormStatus.Echelle_Condensee = p_Condenser
			_frmMain.Configuration_Menu_Echelle(_oFormStatus)
		End If
		' With no marked task, the view returns to its previous start date. Otherwise it moves to
		' the earliest marked task's date.
		If lint_Position_Affichage = 0 Then
			Aller_Positionne_Ecran(ltemp_DebutAffich, ltemp_DebutAffich, 0, 0.0, True)
		Else
			Aller_Positionne_Ecran(ltemp_DebutAffich, ltemp_DateLibre, ltemp_NbJou, 0.2, True)
		End If
	End Sub

	''' <summary>
	''' Configurer l'impression
	''' </summary>
	Public Sub Action_Configurer_Impression()
		_obj_Gantt.ShowPageSetupDialog()
	End Sub

	''' <summary>
	''' Imprimer
	''' </summary>
	Public Sub Action_Imprimer(ByVal p_Apercu As Boolean)
		Dim ltemp_DateDeb, ltemp_DateFin, ltemp_DateDebAffich As Date
		Dim ltemp_DateFinAffich As Date
		Dim lfont_TitreImpression As Font = Nothing

		' The full time-scale range is saved for restoring after printing. The visible range is
		' offered as the default print period.
		_obj_Gantt.GetCurrentViewDates(ltemp_DateDebAffich, ltemp_DateFinAffich)
		ltemp_DateDeb = _obj_Gantt.TimeScaleStart
		ltemp_DateFin = _obj_Gantt.TimeScaleEnd

		Dim lfdi__Imp As New frmDialogImpGantt(_oBag, _oPlanning, Me, p_Apercu)
		lfdi__Imp.dat_DateDebut.BoxDate = ltemp_DateDebAffich
		lfdi__Imp.dat_DateFIn.BoxDate = ltemp_DateFinAffich
		lfdi__Imp.Formulaire_Configurer()
		If lfdi__Imp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
			' The time-scale range is temporarily narrowed to the dialog's dates, so only that
			' period is printed.
			_obj_Gantt.TimeScaleStart = lfdi__Imp.dat_DateDebut.BoxDate
			_obj_Gantt.TimeScaleEnd = lfdi__Imp.dat_DateFIn.BoxDate
			_obj_Gantt.TimeScaleStart = lfdi__Imp.dat_DateDebut.BoxDate


			_obj_Gantt.Printer.Orientation = VcOrientation.vcOrientLandscape
			_obj_Gantt.Printer.DocumentName = "DirectPlanning 2"
			' The centre border box gets two bold 12-point rows in the existing font family. The
			' first row holds the application name from the system registry, " - ", and the active
			' display mode label. The second row holds a single space.
			Dim lbox_Cartouche As VcBorderBox = _obj_Gantt.BorderArea.BorderBox(VcBorderBoxPosition.vcCenter)
			lbox_Cartouche.Type = VcBorderBoxType.vcTwoRow
			lfont_TitreImpression = New Font(lbox_Cartouche.TextFont(1).FontFamily, 12, FontStyle.Bold)
			lbox_Cartouche.TextFont(1) = lfont_TitreImpression
			lbox_Cartouche.Text(1) = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Nom_Application) & " - " & FormStatus.AffichageActif.Enregistrement.LIB_MODE_AFFICHAGE
			lbox_Cartouche.TextFont(2) = lfont_TitreImpression
			lbox_Cartouche.Text(2) = " "

			If p_Apercu Then
				_obj_Gantt.ShowPrintPreviewDialog()
			Else
				_obj_Gantt.ShowPrintDialog()
			End If
			' The saved range and the previous visible start are restored after the preview or
			' print dialog closes.
			_obj_Gantt.TimeScaleStart = ltemp_DateDeb
			_obj_Gantt.TimeScaleEnd = ltemp_DateFin
			_obj_Gantt.TimeScaleStart = ltemp_DateDeb
			_obj_Gantt.ScrollToDate(ltemp_DateDebAffich, VcHorizontalAlignment.vcGANTTDefaultHorizontalAlign, 0)
		End If

		' The title font exists only when the dialog was confirmed. It is disposed after the
		' border box has been used for printing.
		If lfont_TitreImpression IsNot Nothing Then
			lfont_TitreImpression.Dispose()
		End If
		' Dans le cas ou on imprime et qu'il existe un filtre, il ne faut pas que le filtre soit sauvegarder
		_obj_Gantt.ActiveNodeFilter = Nothing
		lfdi__Imp.Dispose()
		lfdi__Imp = Nothing
		' Highlighting is re-applied after the filter reset above.
		_frmMain.MDI_Mettre_En_Evidence()
	End Sub

	''' <summary>
	''' Aller à  une date ou à  la fin de l'affichage dans le Gantt
	''' </summary>
	Public Sub Action_Aller(ByVal p_Navigation As eNavigationXgantt)
		' Horizon start and end use the time-scale bounds, and the current date uses Now. Unlisted
		' values do nothing.
		Select Case p_Navigation
			Case eNavigationXgantt.Debut_Horizon
				Action_Aller_UneDate(_obj_Gantt.TimeScaleStart)
			Case eNavigationXgantt.Debut_Planning
				Aller_DebutPlanning()
			Case eNavigationXgantt.Ecran_Precedent
				Aller_EcranPrecedent()
			Case eNavigationXgantt.Date_Actuelle
				Action_Aller_UneDate(Now)
			Case eNavigationXgantt.Ecran_Suivant
				Aller_EcranSuivant()
			Case eNavigationXgantt.Fin_Planning
				Aller_FinPlanning()
			Case eNavigationXgantt.Fin_Horizon
				Action_Aller_UneDate(_obj_Gantt.TimeScaleEnd)
			Case eNavigationXgantt.Selection
				Aller_Selection()
			Case eNavigationXgantt.Debut_Aide_Planification
				Aller_DateDebutAidePlanification()
			Case eNavigationXgantt.Fin_Aide_Planification
				Aller_DateFinAidePlanification()
			Case eNavigationXgantt.Scroll_Precedent
				Aller_ScrollPrecedent()
			Case eNavigationXgantt.Scroll_Suivant
				Aller_ScrollSuivant()
		End Select
	End Sub

	''' <summary>
	''' Positionner l'affichage sur une date donnée
	''' </summary>
	Public Sub Action_Aller_UneDate(ByVal p_Date As DateTime, Optional ByVal p_Ajustement As Decimal = 0.2)
		Dim lbln_Gele As Boolean = False
		Dim ltemp_Date1 As DateTime
		Dim ltemp_DateFin As Date
		Dim ltemp_DebutAffich As Date
		Dim l_Essai As Integer = 0

		' Runs only while the chart is visible. It tries up to six times, since l_Essai is checked
		' against 5 before being incremented.
		If _obj_Gantt.Visible Then
			While Not lbln_Gele AndAlso l_Essai <= 5
				l_Essai += 1
				_obj_Gantt.GetCurrentViewDates(ltemp_DebutAffich, ltemp_DateFin)
				Dim lint_NbJou As Integer = _CalendrierEchelle.CalcDuration(ltemp_DebutAffich, ltemp_DateFin)
				ltemp_Date1 = Aller_Positionne_Ecran(ltemp_DebutAffich, p_Date, lint_NbJou, p_Ajustement, False)

				_obj_Gantt.GetCurrentViewDates(ltemp_DebutAffich, ltemp_DateFin)
				' A retry happens only when all of these hold: the returned target is set, the
				' view start is still later than it, and they differ in day or hour. For example,
				' a target of 10:00 with the view at 14:00 the same day retries, while a view at
				' 10:30 is accepted.
				If Not (ltemp_Date1 = DateTime.MinValue OrElse ltemp_DebutAffich <= ltemp_Date1) _
				  AndAlso (ltemp_DebutAffich.Date <> ltemp_Date1.Date OrElse ltemp_DebutAffich.TimeOfDay.Hours <> ltemp_Date1.TimeOfDay.Hours) Then
					' Targets equal to the horizon start or end are accepted as they are.
					' Otherwise the chart is unfrozen and refrozen before the next attempt.
					If ltemp_Date1 <> _oFormStatus.AffichageActif.DateFinHorizon _
					  AndAlso ltemp_Date1 <> _oFormStatus.AffichageActif.DateDebutHorizon Then
						Formulaire_Geler_Xgantt(False)
						Formulaire_Geler_Xgantt(True)
						Continue While
					End If
				End If
				lbln_Gele = True
			End While
		End If
	End Sub

	''' <summary>
	''' Aller de page en page en avant
	''' </summary>
	Private Sub Aller_EcranSuivant()
		Dim ltemp_DateFin As Date
		Dim ltemp_Date As Date
		Dim ltemp_Date1 As Date
		Dim lint_NbMin As Integer
		_obj_Gantt.GetCurrentViewDates(ltemp_Date, ltemp_DateFin)
		' In condensed mode, the window length comes from the calendar duration; otherwise it is
		' the raw minute difference. In either case it is added as minutes. For example, a view
		' from 08:00 to 20:00 gives 720 and a target of 20:00.
		If FormStatus.Echelle_Condensee Then
			lint_NbMin = _CalendrierEchelle.CalcDuration(ltemp_Date, ltemp_DateFin)
		Else
			lint_NbMin = CInt(DateDiff(DateInterval.Minute, ltemp_Date, ltemp_DateFin))
		End If
		ltemp_Date1 = ltemp_Date.AddMinutes(lint_NbMin)
		Aller_Positionne_Ecran(ltemp_Date, ltemp_Date1, lint_NbMin, 0.0, False)
	End Sub


	''' <summary>
	''' Controle:
	''' Vérifie si la date est comprise sur l'horizon
	''' </summary>
	Private Function Controle_Changement_Date(ByVal p_Date As Date) As Boolean

		' Both horizon bounds are inclusive.
		If p_Date >= FormStatus.AffichageActif.DateDebutHorizon AndAlso p_Date <= FormStatus.AffichageActif.DateFinHorizon Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' Aller de page en page en arrière
	''' </summary>
	Private Sub Aller_EcranPrecedent()
		Dim ltemp_DateFin As Date
		Dim ltemp_Date As Date
		Dim ltemp_Date1 As Date
		Dim lint_NbMin As Integer
		_obj_Gantt.GetCurrentViewDates(ltemp_Date, ltemp_DateFin)
		If FormStatus.Echelle_Condensee Then
			lint_NbMin = _CalendrierEchelle.CalcDuration(ltemp_Date, ltemp_DateFin)
		Else
			lint_NbMin = CInt(DateDiff(DateInterval.Minute, ltemp_Date, ltemp_DateFin))
		End If
		' Same as the forward move but subtracted. For example, a view from 08:00 to 20:00 moves
		' back to 20:00 the previous day.
		ltemp_Date1 = ltemp_Date.AddMinutes(lint_NbMin * -1)
		Aller_Positionne_Ecran(ltemp_Date, ltemp_Date1, lint_NbMin, 0.0, False)

	End Sub

End Class
