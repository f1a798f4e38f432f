' Manages the weeks of a calendar in the calendar detail form. It assigns a standard weekly week
' type, creates or deletes an exceptional week, edits exceptional day types through a modal
' picker, and redraws the selected row of the week list. Each creation reads the date stored in
' the Tag of the selected lis_Semaines item. It first makes sure
' ClasseGestion.Semaines.Enregistrement exists, then sets a flag and a code, calls Valider before
' Enregistrer, and finally calls f_Actualise_Liste. Day controls in Panel_Droite are found by name
' with a zero-based suffix, while callers pass day numbers from 1 to 7.
Imports System.Windows.Forms
Imports DirectPlanning.AppLayer

Partial Public Class frmDetailCalendrier
	Inherits frmAdvDetailRoot

	''' <summary>
	''' Procédure évènementielle de sélection d'une semaine type lors de la création initiale du calendrier
	''' </summary>
	Private Function f_Affiche_Picker_Semaine_Type(ByVal p_strCode As String, ByVal p_blnPositionDroite As Boolean) As String
		' Opens the week type list as a read-only picker with p_strCode preselected. On OK it
		' returns the code picked in the dialog; on any other result it returns p_strCode
		' unchanged. The Using block disposes the dialog after the code has been read.
		Using l_frmListeSemainesType As New frmListeSemainesType(_oBag, _oPlanning)
			l_frmListeSemainesType.Mode_Selection = True
			l_frmListeSemainesType.Formulaire_Initialiser()
			l_frmListeSemainesType.Formulaire_Configurer(eModeSaisie.consultation)

			l_frmListeSemainesType.Code_Semaine_Selectionner = p_strCode

			If p_blnPositionDroite Then
				' Places the picker 15 pixels right of the cursor and centres it vertically on the
				' cursor, e.g. mouse Y 400 and height 300 give Top 250.
				l_frmListeSemainesType.StartPosition = FormStartPosition.Manual
				l_frmListeSemainesType.Left = Control.MousePosition.X + 15
				l_frmListeSemainesType.Top = CInt(MousePosition.Y - l_frmListeSemainesType.Height / 2)
			End If

			' Affichage du formulaire pour sélectionner un calendrier par modale
			If l_frmListeSemainesType.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
				Return l_frmListeSemainesType.Code_Semaine_Selectionner
			Else
				Return p_strCode
			End If
		End Using

	End Function

	''' <summary>
	''' Affichage de la fiche de détail d'un jour type
	''' Intercepte l'annulation de la création
	''' </summary>
	''' <param name="p_strCode"></param>
	''' <param name="p_blnNouveau"></param>
	''' <param name="p_blnControle"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function f_Affiche_Picker_Horaire_Type(ByVal p_strCode As String, ByVal p_blnNouveau As Boolean, Optional ByVal p_blnControle As Boolean = False, Optional ByVal p_intNumJour As Integer = 0) As String
		' Returns the code of the exceptional day type created or edited in frmDetailJourTypeV2,
		' or p_strCode when nothing is saved. An empty string is returned only when the dialog is
		' cancelled and p_blnControle is set.
		Using l_frmDetailHorairetype As New frmDetailJourTypeV2(_oBag, _oPlanning, Nothing)
			Dim l_lblPlageCourante As System.Windows.Forms.Label
			Dim l_intIndexPlage As Integer

			If p_blnNouveau Then
				' A new day type is attached to the exceptional week of the current calendar week.
				l_frmDetailHorairetype.CodeSemaine = ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE
				l_frmDetailHorairetype.Categorie = eJourType.Exceptionnel

				' The day date is the week start plus (p_intNumJour - 1) days, e.g. day 3 gives
				' start + 2 days.
				l_frmDetailHorairetype.OptionAjout = ClasseGestion.Semaines.Enregistrement.DATE_DEBUT_SEMAINE.AddDays(p_intNumJour - 1)

				l_frmDetailHorairetype.Formulaire_Configurer(eModeSaisie.creation, p_strCode)

				' Parcourt les plages existantes dans l'ancien jour type
				For l_intIndexPlage = 1 To 5
					' Label names combine the zero-based day and slot, e.g. day 3 and slot 1 give
					' "lbl_Plage2_0".
					l_lblPlageCourante = DirectCast(Panel_Droite.Controls("lbl_Plage" & (p_intNumJour - 1) & "_" & (l_intIndexPlage - 1)), Label)
					If Not l_lblPlageCourante Is Nothing AndAlso l_lblPlageCourante.Text.Trim.Length > 0 Then
					End If
				Next
			Else
				l_frmDetailHorairetype.Formulaire_Configurer(eModeSaisie.modification, p_strCode)
			End If
			l_frmDetailHorairetype.StartPosition = FormStartPosition.Manual
			l_frmDetailHorairetype.Left = Control.MousePosition.X + 15
			l_frmDetailHorairetype.Top = CInt(MousePosition.Y - l_frmDetailHorairetype.Height / 2)
			' Category is set to Exceptionnel after configuration in both creation and
			' modification mode.
			l_frmDetailHorairetype.Categorie = eJourType.Exceptionnel

			' Affichage du formulaire de détail du jour type par modale
			If l_frmDetailHorairetype.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
				' On OK the category is stamped again as a Short and the record is saved before
				' its code is returned. If the form has no ClasseGestion, execution falls through
				' to return p_strCode.
				If Not l_frmDetailHorairetype.ClasseGestion Is Nothing Then
					l_frmDetailHorairetype.ClasseGestion.Enregistrement.CATEGORIE_JOUR_TYPE = CShort(eJourType.Exceptionnel)
					l_frmDetailHorairetype.ClasseGestion.Enregistrer()
					Return l_frmDetailHorairetype.ClasseGestion.Enregistrement.COD_JOUR_TYPE
				End If

			Else
				' Cas de l'annulation pour un nouveau jour -> critère
				If p_blnControle Then
					Return String.Empty
				End If
			End If

			Return p_strCode
		End Using
	End Function

	''' <summary>
	''' Active les contrôles de saisie pour un jour et désactive les contrôles d'horaires
	''' </summary>
	''' <param name="p_intJour">Jour concerné</param>
	''' <remarks></remarks>
	Private Sub f_Active_Jour_Type(ByVal p_intJour As Integer, ByVal p_blnActif As Boolean)
		' Switches day p_intJour (1 to 7) to day-type mode. The control names use p_intJour - 1,
		' so day 1 uses "lbl_JourType0", "chk_JourType0" and so on.
		Dim l_lblJourType As Label

		l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & CStr(p_intJour - 1)), Label)
		Dim l_chkJourType As CheckBox = DirectCast(Panel_Droite.Controls("chk_JourType" & CStr(p_intJour - 1)), CheckBox)
		Dim l_chkHoraireX As CheckBox = DirectCast(Panel_Droite.Controls("chk_HoraireX" & CStr(p_intJour - 1)), CheckBox)

		Panel_Droite.Controls("btn_Action" & CStr(p_intJour - 1)).Visible = p_blnActif

		' Activation checks chk_JourType and unchecks chk_HoraireX so only one mode is ticked for
		' the day. Deactivation only hides btn_Action and greys the label, leaving both checkboxes
		' as they are.
		If p_blnActif Then
			l_chkJourType.Checked = p_blnActif
			l_chkHoraireX.Checked = Not p_blnActif

			' Activation des contrôles Jour type
			l_lblJourType.BackColor = Color.White

			Return
		End If

		Dim l_CouleurControle As System.Drawing.Color

		' Désactivation des contrôles Jour type
		l_lblJourType.BackColor = SystemColors.Control

	End Sub

	''' <summary>
	''' Active les contrôles de saisie pour un jour et désactive les contrôles de jour type
	''' </summary>
	''' <param name="p_intJour">Jour concerné</param>
	''' <remarks></remarks>
	Private Sub f_Active_Jour_Horaire(ByVal p_intJour As Integer, ByVal p_blnActif As Boolean)
		' Mirror of f_Active_Jour_Type for the schedule mode. It toggles btn_HoraireX and, when
		' activating, checks chk_HoraireX and unchecks chk_JourType. It does not recolour the
		' label on activation.
		Dim l_lblJourType As Label

		l_lblJourType = DirectCast(Panel_Droite.Controls("lbl_JourType" & CStr(p_intJour - 1)), Label)
		Dim l_chkJourType As CheckBox = DirectCast(Panel_Droite.Controls("chk_JourType" & CStr(p_intJour - 1)), CheckBox)
		Dim l_chkHoraireX As CheckBox = DirectCast(Panel_Droite.Controls("chk_HoraireX" & CStr(p_intJour - 1)), CheckBox)

		Panel_Droite.Controls("btn_HoraireX" & CStr(p_intJour - 1)).Visible = p_blnActif

		If p_blnActif Then
			l_chkJourType.Checked = Not p_blnActif
			l_chkHoraireX.Checked = p_blnActif

			Return
		End If

		Dim l_CouleurControle As System.Drawing.Color

		' Désactivation des contrôles Jour type
		l_lblJourType.BackColor = SystemColors.Control

	End Sub

	''' <summary>
	''' Returns False when no week row is selected or when any add or save fails; returns True once
	''' both the exceptional week and the calendar week are saved.
	''' </summary>
	Private Function f_Creation_Semaine_Exceptionnelle() As Boolean
		Dim l_strCodeSemaine As String
		Dim l_Classe As New claAppGestionSemaine(_oBag, _oPlanning)
		Dim l_datDate As DateTime

		If lis_Semaines.SelectedItems.Count > 0 Then
			l_datDate = CDate(f_getSelectedItem.Tag)

			' Enregistrement de l'objet sémaine du calendrier
			If ClasseGestion.Semaines.Enregistrement Is Nothing Then
				' The calendar week record is created on first use for the calendar code and the
				' selected date; later steps write to it.
				If Not ClasseGestion.Semaines.Ajouter(ClasseGestion.CodeCalendrier, l_datDate) Then
					Return False
				End If
			End If

			' The exceptional week code is derived from the week kind, the calendar code and the
			' date. An existing week with that code is reused, otherwise a new one is added.
			l_strCodeSemaine = l_Classe.GetCodeSemaine(eSemaineType.Exceptionnelle, ClasseGestion.CodeCalendrier, l_datDate)

			' Chargement de la semaine exceptionnelle
			If Not l_Classe.Charger(l_strCodeSemaine) Then
				' Cas de création de la semaine exceptionnelle
				If Not l_Classe.Ajouter(l_strCodeSemaine, eSemaineType.Exceptionnelle) Then
					' On a failed add, the calendar week loaded or added above is unloaded before
					' returning.
					ClasseGestion.Semaines.Decharger()
					Return False
				End If
			End If

			' Valider precedes Enregistrer here and for ClasseGestion.Semaines, the same order
			' used by every save in this form.
			l_Classe.Valider()

			If Not l_Classe.Enregistrer() Then
				l_Classe.Decharger()
				ClasseGestion.Semaines.Decharger()
				Return False
			End If

			' The link is written only after the exceptional week is saved, so COD_SEMAINE_TYPE
			' holds the saved code.
			ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = True

			ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = l_Classe.Enregistrement.COD_SEMAINE_TYPE

			ClasseGestion.Semaines.Valider()

			If Not ClasseGestion.Semaines.Enregistrer() Then
				l_Classe.Decharger()
				Return False
			End If
			' The exceptional week class is unloaded only after its code has been copied into the
			' calendar week.
			l_Classe.Decharger()
			f_Actualise_Liste(f_getSelectedItem(), ClasseGestion.Semaines.Enregistrement)

			Return True
		Else
			Return False

		End If
	End Function

	''' <summary>
	''' Supprime une semaine exceptionnelle
	''' </summary>
	''' <param name="p_strCode">Code de la semaine exceptionnelle</param>
	''' <remarks>Si le code est non renseigné, il sera recherché dans le calendrier semaine</remarks>
	Private Function f_Suppression_Semaine_Exceptionnelle(Optional ByVal p_strCode As String = "") As Boolean
		' Message events are turned off before deletion. The method returns False only when the
		' week cannot be loaded; once it is loaded it returns True whatever Supprimer returns.
		Dim l_Classe As New claAppGestionSemaine(_oBag, _oPlanning)
		Dim l_strCodeSemaine As String

		l_Classe.Active_Evenement_Message = False

		' A blank code falls back to the exceptional week code of the current calendar week.
		If p_strCode.Trim.Length = 0 Then
			' Test de suppression d'une semaine exceptionnelle? -> Il manque le code dans le formulaire appelant
			l_strCodeSemaine = ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE
		Else
			' Test de suppression d'une semaine
			l_strCodeSemaine = p_strCode
		End If

		If l_Classe.Charger(l_strCodeSemaine) Then
			l_Classe.Supprimer()
			l_Classe.Decharger()
			l_Classe = Nothing
		Else
			l_Classe = Nothing
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' Actualise l'item passé en paramètre avec les informations de code de jour pour chaque jour de la semaine
	''' </summary>
	''' <param name="p_Item">Item de la liste à modifier</param>
	''' <param name="p_Enregistrement">Enregistrement de semaine standard</param>
	Private Sub f_Actualise_Liste(ByVal p_Item As ListViewItem, ByRef p_Enregistrement As dsCalendrier.CALENDRIER_SEMAINERow)
		' Column layout: subitem 3 shows the standard week label and subitems 4 to 10 show days 1
		' to 7. A Nothing record clears all eight cells.
		Dim l_rowSemaine As dsCalendrier.CALENDRIER_SEMAINERow = p_Enregistrement

		If Not l_rowSemaine Is Nothing Then
			Dim l_rowSemaineException As dsCalendrier.SEMAINE_TYPERow
			Dim l_rowSemaineStd As dsCalendrier.SEMAINE_TYPERow
			Dim l_rowSemaineCourante As dsCalendrier.SEMAINE_TYPERow
			Dim l_jourSemaines As dsCalendrier.JOUR_TYPERow()

			If l_rowSemaine.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
				l_rowSemaineException = l_rowSemaine.SEMAINE_TYPERowBySEMAINE_TYPE_EXCEPTIONNELLE
			Else
				l_rowSemaineException = Nothing
			End If

			If l_rowSemaine.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
				l_rowSemaineStd = l_rowSemaine.SEMAINE_TYPERowBySEMAINE_TYPE_HEBDO
				p_Item.SubItems(3).Text = l_rowSemaineStd.LIB_SEMAINE_TYPE
			Else
				l_rowSemaineStd = Nothing
				p_Item.SubItems(3).Text = ""
			End If

			' A day cell is filled only from the active exceptional week when its
			' J{n}_COD_JOUR_TYPE is not blank. Every other case clears the cell, including days
			' that come from the standard week.
			For l_intI As Integer = 1 To 7
				' Cas de la semaine exceptionnelle active
				If Not l_rowSemaineException Is Nothing AndAlso _
				   l_rowSemaineException("J" & l_intI & "_COD_JOUR_TYPE").ToString.Trim.Length > 0 Then
					l_rowSemaineCourante = l_rowSemaineException
				Else
					If Not l_rowSemaineStd Is Nothing AndAlso _
					   l_rowSemaineStd("J" & l_intI & "_COD_JOUR_TYPE").ToString.Trim.Length > 0 Then
						p_Item.SubItems(3 + l_intI).Text = ""
						Continue For

					Else
						p_Item.SubItems(3 + l_intI).Text = ""
						Continue For

					End If
				End If
				If l_rowSemaineCourante("J" & l_intI & "_COD_JOUR_TYPE").ToString.Trim.Length > 0 Then
					' The label comes from the first parent row of relation
					' "JOUR_TYPE_SEMAINE_TYPE_J{n}". For example, day 2 reads column
					' J2_COD_JOUR_TYPE, follows relation JOUR_TYPE_SEMAINE_TYPE_J2 and writes
					' subitem 5.
					l_jourSemaines = DirectCast(l_rowSemaineCourante.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & l_intI), dsCalendrier.JOUR_TYPERow())

					Dim l_jour As dsCalendrier.JOUR_TYPERow
					If Not l_jourSemaines Is Nothing Then
						If l_jourSemaines.Length > 0 Then
							l_jour = l_jourSemaines(0)
							p_Item.SubItems(3 + l_intI).Text = l_jour.LIB_JOUR_TYPE
						Else
							p_Item.SubItems(3 + l_intI).Text = ""
						End If
					Else
						p_Item.SubItems(3 + l_intI).Text = ""
					End If
				Else
					p_Item.SubItems(3 + l_intI).Text = ""
				End If
			Next
		Else
			p_Item.SubItems(3).Text = ""
			For l_intI As Integer = 1 To 7
				p_Item.SubItems(3 + l_intI).Text = ""
			Next
		End If
	End Sub

	''' <summary>
	''' Links the selected week to the standard week type p_strCodeSemaine by setting the weekly
	''' flag and code. It creates the calendar week record first if needed, then saves and refreshes
	''' the row. It returns False when nothing is selected or a save fails.
	''' </summary>
	Private Function f_Creation_Semaine_Standard(ByVal p_strCodeSemaine As String) As Boolean
		Dim l_datDate As DateTime

		If lis_Semaines.SelectedItems.Count > 0 Then
			l_datDate = CDate(f_getSelectedItem.Tag)

			' Enregistrement de l'objet sémaine du calendrier
			If ClasseGestion.Semaines.Enregistrement Is Nothing Then
				If Not ClasseGestion.Semaines.Ajouter(ClasseGestion.CodeCalendrier, l_datDate) Then
					Return False
				End If
			End If
			ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE = True

			ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_TYPE_HEBDO = p_strCodeSemaine

			ClasseGestion.Semaines.Valider()

			If Not ClasseGestion.Semaines.Enregistrer() Then
				Return False
			End If
			f_Actualise_Liste(f_getSelectedItem(), ClasseGestion.Semaines.Enregistrement)

			Return True
		Else
			Return False

		End If
	End Function

	''' <summary>
	''' Supprime la semaine courante
	''' </summary>
	Private Function f_Supprime_Semaine_Courante() As Boolean
		' Returns True only when the calendar week record itself is deleted.
		Dim l_Classe As New claAppGestionSemaine(_oBag, _oPlanning)
		Dim l_blnOK As Boolean = False
		Dim l_blnSupprimerSemaine As Boolean = True

		' Gestion des événements -> Ici désactive la gestion de message  à la suppression d'une semaine
		l_Classe.Active_Evenement_Message = False

		If Not ClasseGestion.Semaines.Enregistrement Is Nothing Then
			' Vérifie s'il existe une semaine exceptionnelle
			If ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE Then
				' Any checked day-type or schedule checkbox among the seven days keeps the
				' exceptional week.
				For l_intI As Integer = 0 To 6
					If DirectCast(Panel_Droite.Controls("chk_JourType" & CStr(l_intI)), CheckBox).Checked Then
						l_blnSupprimerSemaine = False
						Exit For
					End If

					If DirectCast(Panel_Droite.Controls("chk_HoraireX" & CStr(l_intI)), CheckBox).Checked Then
						l_blnSupprimerSemaine = False
						Exit For
					End If
				Next

				If l_blnSupprimerSemaine Then
					' When no day is checked, the exceptional week is deleted and its flag and
					' code are cleared on the calendar week, which is then saved.
					If l_Classe.Charger(ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE) Then
						l_Classe.Valider()

						If l_Classe.Supprimer() Then
							ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE = False
							ClasseGestion.Semaines.Enregistrement.COD_SEMAINE_EXCEPTIONNELLE = String.Empty

							ClasseGestion.Semaines.Valider()

							ClasseGestion.Semaines.Enregistrer()
						End If
					End If

					' Decharger runs whether or not Charger succeeded.
					l_Classe.Decharger()
				End If
			End If

			' The calendar week is deleted only when neither flag remains set. For example, with
			' the weekly flag still active the method returns False, even if the exceptional week
			' was just removed.
			If Not ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_EXCEPTIONNELLE_ACTIVE AndAlso _
			   Not ClasseGestion.Semaines.Enregistrement.FLAG_SEMAINE_TYPE_HEBDO_ACTIVE Then
				l_blnOK = True
			End If

			If l_blnOK Then
				ClasseGestion.Semaines.Supprimer()
				' The current week is reloaded before the row is cleared by passing Nothing to
				' f_Actualise_Liste.
				f_Charger_Semaine_Courante()
				f_Actualise_Liste(f_getSelectedItem(), Nothing)
			End If

		End If

		Return l_blnOK
	End Function


	''' <summary>
	''' Clicking the caption toggles the checkbox only while it is enabled. The click handler is
	''' then called directly, because setting Checked in code does not raise Click.
	''' </summary>
	Private Sub lbl_Semaine_Type1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Semaine_Type1.Click
		If chk_SemaineType1.Enabled Then
			chk_SemaineType1.Checked = Not chk_SemaineType1.Checked
			chk_SemaineType1_Click(sender, e)
		End If
	End Sub

	''' <summary>
	''' The label Tag holds the zero-based day suffix used to find chk_JourType{n}. The checkbox,
	''' not the label, is passed as sender so the shared handler sees the checkbox.
	''' </summary>
	Private Sub lbl_Titre_JourType_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Titre_JourType_0.Click, lbl_Titre_JourType_1.Click, lbl_Titre_JourType_2.Click, lbl_Titre_JourType_3.Click, lbl_Titre_JourType_4.Click, lbl_Titre_JourType_5.Click, lbl_Titre_JourType_6.Click
		If DirectCast(Panel_Droite.Controls.Item("chk_JourType" & DirectCast(sender, Label).Tag), CheckBox).Enabled Then
			DirectCast(Panel_Droite.Controls.Item("chk_JourType" & DirectCast(sender, Label).Tag), CheckBox).Checked = Not DirectCast(Panel_Droite.Controls.Item("chk_JourType" & DirectCast(sender, Label).Tag), CheckBox).Checked
			chk_JourType0_Click(DirectCast(Panel_Droite.Controls.Item("chk_JourType" & DirectCast(sender, Label).Tag), CheckBox), e)
		End If
	End Sub

	''' <summary>
	''' Same scheme as the day-type captions, applied to the chk_HoraireX{n} checkboxes and their
	''' shared click handler.
	''' </summary>
	Private Sub lbl_Titre_Horaire_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Titre_Horaire_0.Click, lbl_Titre_Horaire_1.Click, lbl_Titre_Horaire_2.Click, lbl_Titre_Horaire_3.Click, lbl_Titre_Horaire_4.Click, lbl_Titre_Horaire_5.Click, lbl_Titre_Horaire_6.Click
		If DirectCast(Panel_Droite.Controls.Item("chk_HoraireX" & DirectCast(sender, Label).Tag), CheckBox).Enabled Then
			DirectCast(Panel_Droite.Controls.Item("chk_HoraireX" & DirectCast(sender, Label).Tag), CheckBox).Checked = Not DirectCast(Panel_Droite.Controls.Item("chk_HoraireX" & DirectCast(sender, Label).Tag), CheckBox).Checked
			chk_HoraireX0_Click(DirectCast(Panel_Droite.Controls.Item("chk_HoraireX" & DirectCast(sender, Label).Tag), CheckBox), e)
		End If
	End Sub

	''' <summary>
	''' Toggles the annual week checkbox when it is enabled, without calling any click handler.
	''' </summary>
	Private Sub lbl_Type_Semaine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Type_Semaine.Click
		If chk_SemaineType_Annuelle.Enabled Then
			chk_SemaineType_Annuelle.Checked = Not chk_SemaineType_Annuelle.Checked
		End If
	End Sub

End Class
