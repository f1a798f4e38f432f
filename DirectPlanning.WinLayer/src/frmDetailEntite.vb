Option Strict Off
Option Explicit On

Imports DirectPlanning
Imports CalreVo.Kernel
Imports CalreVo.Controls

''' <summary>
''' Fenêtre de détail pour la gestion des entités
''' </summary>
''' <remarks></remarks>
''' <history>
''' </history>
Public Class frmDetailEntite

	Inherits frmAdvDetailRoot

	''' <summary>
	''' Instance de classe palette DP
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _oPalette As New claPaletteDP

	''' <summary>
	''' Couleur travaillé initialement affichée
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _Couleur_Initiale As Drawing.Color = Drawing.Color.White

	''' <summary>
	''' Row de l'entite sélectionné
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _RowConfig As dsConfigEntite0.CONFIG_ENTITERow

	''' <summary>
	''' Indique que le formulaire a été modifié
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _FormulaireModifie As Boolean

	''' <summary>
	''' Numéro de la liaison forcée optionnelle
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _Num_Liaison_Force As Integer = -1

	''' <summary>
	''' Code de la liaison forcée optionnelle
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _Cod_Liaison_Force As String = ""

	''' <summary>
	''' Libelle de la liaison forcée optionnelle
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _Lib_Liaison_Force As String = ""

	''' <summary>
	''' Indique que le formulaire est chargé
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _FormulaireCharge As Boolean

	''' <summary>
	''' This is the read-only configuration of this window's entity number. It supplies labels,
	''' parameter labels and types, and liaison flags.
	''' </summary>
	Private _oclaConfigEntite As claAppGestionConfigEntite

	''' <summary>
	''' Hauteur de la zone de saisie des parametres
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _intHauteurZoneParametre As Integer

	''' <summary>
	''' Hauteur de la zone des liaisons
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _intHauteurZoneLiaison As Integer


	''' <summary>
	''' Table indiquant si la liaison a changée
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _tab_Cod_Liaison As SortedList(Of Integer, String)


	''' <summary>
	''' Tableau indiquant si la liaison i a été modifiée
	''' </summary>
	''' <remarks></remarks>
	''' <history>	
	''' </history>
	Private _tabModifLiaison As Boolean() = New Boolean(9) {}

	''' <summary>
	''' Tooltip de la fenêtre principale
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _ToolTip As New ToolTip

	''' <summary>
	''' Indique que la modification des liaisons sont possibles ou non
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Private _blnModificationLiaison As Boolean

	''' <summary>
	''' Evénement lorsqu'une modification intervient sur une entité liée
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	''' <history></history>
	Public Event Modification_Entite_Liee(ByRef sender As Object, ByRef e As EventDetailEntite)

	''' <summary>
	''' Evénement lorsqu'un enregistrement est sauvegardé - 800 - 
	''' </summary>
	''' <param name="sender">Objet que invoque l'évènement</param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Public Event Nouvelle_Entite(ByRef sender As Object, ByRef e As EventNouvelleEntite)

	''' <summary>
	''' Accède a la valeur de la liaison à forcer , Numéro fixe 1 à 10
	''' </summary>
	''' <remarks></remarks>
	''' <history></history>
	Public Property Num_Liaison_Force() As Integer
		Set(ByVal value As Integer)
			_Num_Liaison_Force = value
		End Set
		Get
			Return _Num_Liaison_Force
		End Get
	End Property

	''' <summary>
	''' Accède a la valeur du Code de la liaison à forcer
	''' </summary>
	''' <remarks></remarks>
	''' <history> </history>
	Public Property Cod_Liaison_Force() As String
		Set(ByVal value As String)
			_Cod_Liaison_Force = value
		End Set
		Get
			Return _Cod_Liaison_Force
		End Get
	End Property

	''' <summary>
	''' Retourne l'instance de la classe gérant le détail
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Public ReadOnly Property ClasseGestion() As claAppGestionEntite
		Get
			Return _oClassGestion
		End Get
	End Property

	''' <summary>
	''' Active ou désactive les modifications des liaisons
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Public Property Active_Modification_Liaisons() As Boolean
		Set(ByVal value As Boolean)
			_blnModificationLiaison = value
		End Set
		Get
			Return _blnModificationLiaison
		End Get
	End Property

	''' <summary>
	''' Constructeur de la classe
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Public Sub New()
		' Only the other constructor creates _oclaConfigEntite and _tab_Cod_Liaison, so this one
		' cannot run Formulaire_Configurer.
		Call Me.InitializeComponent()
	End Sub

	''' <summary>
	''' Constructeur de la classe
	''' </summary>
	''' <param name="p_oBag"></param>
	''' <param name="p_frmListeParent"></param>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Public Sub New(ByVal p_oBag As claBag, _
	ByVal p_oPlanning As AppLayer.ClaAppPlanning, _
	 ByVal p_frmListeParent As frmAdvListeRoot, _
	 ByVal p_oPalette As claPalette)
		MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
		' Without a palette, a default palette is used. Nested windows receive this window's
		' palette.
		If p_oPalette Is Nothing Then
			_oPalette = New claPaletteDP
		Else
			_oPalette = p_oPalette
		End If

		_strTitreFenetre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1567", "Entités")
		_strNomChampCode = "COD_ENTITE"

		' cet appel est obligatoire pour le Concepteur Windows Form.
		Call InitializeComponent()

		' Mémorisation des hauteurs par défaut
		_intHauteurZoneParametre = pan_Milieu_Vide.Height
		_intHauteurZoneLiaison = grp_Liaison.Height

		' This must exist before Formulaire_Configurer, which fills it through
		' f_Positionne_Donnees_Formulaire.
		_tab_Cod_Liaison = New SortedList(Of Integer, String)

		_oclaConfigEntite = New claAppGestionConfigEntite(_oBag, _oPlanning)
		_oclaConfigEntite.Lecture_Seule = True


		_oClassGestion = New claAppGestionEntite(_oBag, _oPlanning)

		' Liaisons are editable by default. Nested windows copy the parent's setting.
		_blnModificationLiaison = True

	End Sub

	''' <summary>
	''' Localiser les informations du formulaire
	''' </summary>
	''' <remarks></remarks>
	''' <history>
	''' </history>
	Protected Overrides Sub Formulaire_Localiser()
		MyBase.Formulaire_Localiser()
		' Localisation du formulaire
		txt_Cod.LabelText = _oclaConfigEntite.Enregistrement.LABEL_COD_ENTITE
		txt_Lib.LabelText = _oclaConfigEntite.Enregistrement.LABEL_LIB_ENTITE

		txt_Couleur.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0677", "Couleur")

		grp_Liaison.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1568", "Liaisons")


		txt_Cod.MaxLength = 50
		txt_Lib.MaxLength = 200

		_ToolTip.SetToolTip(txt_Couleur, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible"))
		txt_Couleur.ToolTipTexte = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1561", "Gestion des couleurs : Sélection par picker ou première couleur disponible")

		txt_Note.LabelText = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1378", "Notes")

		ong_General.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1540", "Général")
		ong_Memo.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1378", "Notes")
		grp_Detail.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1571", "Détail")

		frmMain.DefInstance.WinMain.Localiser_NotePad(txt_Note)

	End Sub

	''' <summary>
	''' Préparer et configurer le formulaire
	''' </summary>
	''' <param name="p_Mode"></param>
	''' <param name="p_NumEntite"></param>
	''' <param name="p_CodeEntite"></param>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  26/01/2009	Modifié - Ajout de _boolChargerOK
	'''  25/02/2009	Modifié - Definition de _FormulaireCharge
	''' </history>
	Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
	 ByVal p_NumEntite As Integer, _
	 ByVal p_CodeEntite As String) As Boolean

		Call MyBase.Formulaire_Configurer(p_Mode, Nothing)

		' Nothing is configured if this entity number's configuration cannot be loaded.
		If _oclaConfigEntite.Charger(p_NumEntite) = False Then
			Return False
		End If

		'Configuration des zones parametrables
		f_Formulaire_Configurer_Zones_Parametrables()
		f_Formulaire_Configurer_Liaisons()
		tabpan_Param.ResumeLayout()
		_strTitreFenetre = _oclaConfigEntite.Enregistrement.LABEL_ENTITE

		If p_Mode = eModeSaisie.en_Creation Then
			Call Formulaire_Saisie_Initialiser()
		ElseIf p_Mode = eModeSaisie.en_Duplication Then
			Call Formulaire_Saisie_Dupliquer(p_CodeEntite)
		Else
			Call Formulaire_Saisie_Charger(p_CodeEntite)
		End If
		' If neither adding nor loading succeeded, the window was already closed or hidden, and
		' the caller gets False.
		If ClasseGestion.EstNouveau = False AndAlso ClasseGestion.EstCharger = False Then
			Return False
		End If
		Dim _ctl_Liaison As VSTextBox
		'Selection de la liaison automatique si renseignée
		If _Cod_Liaison_Force.Length > 0 Then


			' The forced liaison is checked against the loaded entities. If the code is unknown,
			' both values are reset and nothing is forced.
			Dim Lig As dsEntite0.ENTITERow = _oPlanning.dsEntite.ENTITE.FindByNUM_ENTITECOD_ENTITE(_Num_Liaison_Force, _Cod_Liaison_Force)
			If Lig Is Nothing Then
				_Num_Liaison_Force = -1
				_Cod_Liaison_Force = ""
			Else
				_Lib_Liaison_Force = Lig.LIB_ENTITE
			End If
		End If

		' Only a positive number with a non-blank code is applied. The control lookup needs a
		' number from 1 to 9.
		If _Num_Liaison_Force > 0 AndAlso _Cod_Liaison_Force.Trim.Length > 0 Then
			_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & _Num_Liaison_Force)
			_ctl_Liaison.BoxText = _Cod_Liaison_Force
			_ctl_Liaison.Validate()
			' Validation runs silently here (p_Muet True), so no message box appears while the
			' window is being built.
			Action_Valider_Liaison(_Num_Liaison_Force, True)
		End If

		pan_Milieu_Vide.Height = _intHauteurZoneParametre

		' posTop starts at 19, so a height of 19 means no liaison was placed. In that case the
		' group is hidden and contributes 0 to the window height.
		If _intHauteurZoneLiaison <= 20 Then
			_intHauteurZoneLiaison = 0
			grp_Liaison.Visible = False
		Else
			grp_Liaison.Height = _intHauteurZoneLiaison
			grp_Liaison.Visible = True
		End If


		' The window height is the sum of the visible parts plus fixed margins. For example, 3
		' parameter zones give 6 + 3*26 = 84, and 2 liaisons give 19 + 2*26 = 71. Both values are
		' added to the tab header, detail group and bottom panel heights, plus 40 and 20.
		Me.Height = 40 + _
		 ongr_Ressource.ItemSize.Height + _
		 grp_Detail.Height + _
		 _intHauteurZoneParametre + _
		 _intHauteurZoneLiaison + _
		 pan_Bas.Height + _
		 20


		Call Formulaire_Localiser()

		' The notes tab is marked as holding data when the note is not empty.
		If Not String.IsNullOrEmpty(txt_Note.BoxText) Then
			ong_Memo.TabState = CalreVo.Controls.VSCustomTabPage.eTabState.HasData
		End If

		' This flag is set only at the very end of configuration. Until then,
		' Action_Ouvrir_Fenetre_Detail_Liaison and Action_Ouvrir_Picker_Liaison return
		' immediately, so events raised while the form is filled open no window.
		_FormulaireCharge = True

		If txt_Cod.CanFocus Then
			ActiveControl = txt_Cod
		End If

		Return True

	End Function

	''' <summary>
	''' Initialiser le formulaire en vue d'une saisie
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  22/01/2009	Modifié ClasseGestion.Ajouter
	''' </history>
	Protected Overrides Sub Formulaire_Saisie_Initialiser()

		' Any previous record is cancelled and unloaded, so the management object holds only the
		' new one.
		_oClassGestion.Annuler()
		_oClassGestion.Decharger()

		If ClasseGestion.Ajouter(_oclaConfigEntite.Enregistrement.NUM_ENTITE, "") = True Then
			_rowDetail = _oClassGestion.Enregistrement
			' The new record's colour becomes the value the reset button goes back to.
			_Couleur_Initiale = Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)

			f_Positionne_Donnees_Formulaire()
			Call Formulaire_Agencer()
			_SaisieEnregistree = False
		Else
			_Btn_Escape_clic = True
			Me.Close()
		End If
	End Sub

	''' <summary>
	''' Charger le formulaire en vue d'une modification ou d'une consultation
	''' </summary>
	''' <param name="p_Code">Code de l'enregistrement à modifier</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  22/01/2009	Modifié ClasseGestion.Charger
	''' </history>
	Public Overrides Sub Formulaire_Saisie_Charger(ByVal p_Code As Object)

		If p_Code Is Nothing Then
			Return
		End If

		If ClasseGestion.Charger(_oclaConfigEntite.Enregistrement.NUM_ENTITE, p_Code) = False Then
			_Btn_Escape_clic = True
			Me.Hide()
			Return
		End If

		' A loaded record starts from white, so the reset button first proposes
		' Get_Couleur_Suivante.
		_Couleur_Initiale = Drawing.Color.White
		f_Positionne_Donnees_Formulaire()
		Call Formulaire_Agencer()

	End Sub

	''' <summary>
	''' Dupliquer l'enregistrement
	''' </summary>
	''' <param name="p_Code">Code de l'enregistrement à dupliquer</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  22/01/2009	Modifié ClasseGestion.Dupliquer
	''' </history>
	Protected Overrides Sub Formulaire_Saisie_Dupliquer(ByVal p_Code As String)

		' Same reset as creation, done before duplicating.
		_oClassGestion.Annuler()
		_oClassGestion.Decharger()

		If ClasseGestion.Dupliquer(_oclaConfigEntite.Enregistrement.NUM_ENTITE, p_Code) = True Then
			f_Positionne_Donnees_Formulaire()
			Call Formulaire_Agencer()
		Else
			_Btn_Escape_clic = True
			Me.Close()
		End If

	End Sub

	''' <summary>
	''' Agencer les informations du formulaire (Mode Edition) - Dev structure seule
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  09/12/2008	Modifié - Ajout des instructions pour gérer les zones en lecture seule
	''' </history>
	Protected Overrides Sub Formulaire_Agencer()

		Dim i As Integer = 0
		' Read mode locks every field and button. Modification keeps the code locked because it
		' identifies the record. Creation and duplication allow the code to be typed.
		If _ModeSaisie = eModeSaisie.en_Lecture Then

			txt_Lib.ReadOnly = True
			txt_Cod.ReadOnly = True
			txt_Note.ReadOnly = True
			txt_Couleur.Enabled = False

			txt_Couleur.RbtnEnabled = False
			txt_Couleur.Rbtn2Enabled = False

			Dim _ctl_Zp As ctlSaisieZoneParametrable
			For i = 1 To 10
				_ctl_Zp = pan_Milieu_Vide.Controls("ctl_Zp_" & i)
				If _ctl_Zp Is Nothing = False Then
					_ctl_Zp.LectureSeule = True
				End If
			Next


			Dim _ctl_Liaison As VSTextBox
			For i = 1 To 9

				_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & i)
				If _ctl_Liaison Is Nothing = False Then
					_ctl_Liaison.ReadOnly = True
				End If

				_ctl_Liaison = grp_Liaison.Controls("txt_Lib_Liaison_" & i)
				If _ctl_Liaison Is Nothing = False Then
					_ctl_Liaison.ReadOnly = True
					_ctl_Liaison.RbtnEnabled = False
				End If
			Next

		ElseIf _ModeSaisie = eModeSaisie.en_Modification Then
			txt_Lib.ReadOnly = False
			txt_Cod.ReadOnly = True
		Else
			txt_Lib.ReadOnly = False
			txt_Cod.ReadOnly = False
		End If

	End Sub

	''' <summary>
	''' Configurer le formulaire pour l'affichage
	''' </summary>
	''' <remarks></remarks>
	''' <history></history>
	Private Sub f_Formulaire_Configurer_Zones_Parametrables()

		Dim posTop As Integer = 6
		For i As Integer = 1 To 10

			' A zone is shown only when its LABEL_PARAM_i is not blank. Visible zones are stacked
			' 26 px apart with no gaps, whatever their number.
			If _oclaConfigEntite.Enregistrement.Item("LABEL_PARAM_" & i).ToString.Trim.Length > 0 Then
				f_Ajouter_Zone_Parametrable(i, _
				posTop, _
				_oclaConfigEntite.Enregistrement.Item("LABEL_PARAM_" & i), _
				_oclaConfigEntite.Enregistrement.Item("TYPE_PARAM_" & i))
				posTop += 26
			Else
				f_Masquer_Zone_Parametrable(i)
			End If

		Next

		' The height is 6 plus 26 per visible zone, for example 84 for three zones.
		' Formulaire_Configurer applies it to pan_Milieu_Vide.
		_intHauteurZoneParametre = posTop

	End Sub

	''' <summary>
	''' Afficher une zone parametrable
	''' </summary>
	''' <param name="p_intNumParam">Numero du paramètre</param>
	''' <param name="p_intPosition">Position de l'élément dans le formulaire</param>
	''' <param name="p_strLabelParam">Label du paramètre</param>
	''' <param name="p_intTypeParam">Numéro du type de zone parametrable</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  09/12/2008	Modifié - Ajout des instructions pour gérer les différents types de zones parametrables
	'''  19/02/2009	Modifié - Remplacement des instructions par ctl_param.Texte_Longueur_Champ
	'''  03/03/2010	Modifié - Utilisation de _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.GENERAL, eCleSysRegistre_General.PAYS) avec eCleSysRegistre_General.PAYS
	''' </history>
	Private Sub f_Ajouter_Zone_Parametrable(ByVal p_intNumParam As Integer, _
	 ByVal p_intPosition As Integer, _
	 ByVal p_strLabelParam As String, _
	  ByVal p_intTypeParam As Integer)

		Dim _ctl_param As ctlSaisieZoneParametrable
		_ctl_param = pan_Milieu_Vide.Controls("ctl_Zp_" & p_intNumParam)

		If _ctl_param Is Nothing = False Then
			_ctl_param.Type = p_intTypeParam
			_ctl_param.Top = p_intPosition
			_ctl_param.PaysTelephone = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.GENERAL, eCleSysRegistre_General.PAYS)
			_ctl_param.Numero_Zone = p_intNumParam
			_ctl_param.Label = p_strLabelParam
			_ctl_param.PositionGauche = 246
			' Parameter zones are aligned with the label box.
			_ctl_param.Left = txt_Lib.Left
			_ctl_param.Width = txt_Lib.Width
			_ctl_param.Texte_Longueur_Champ = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3311", "La valeur dépasse la capacité de stockage du champ de donnée.%/Vous ne pouvez pas enregistrer cette valeur")
		End If

	End Sub

	''' <summary>
	''' Masquer une zone parametrable
	''' </summary>
	''' <param name="p_intNumParam">Numero du paramètre</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  09/12/2008	Modifié - Ajout des instructions pour masquer l'élément
	''' </history>
	Private Sub f_Masquer_Zone_Parametrable(ByVal p_intNumParam As Integer)

		Dim _ctl_param As ctlSaisieZoneParametrable
		_ctl_param = pan_Milieu_Vide.Controls("ctl_Zp_" & p_intNumParam)
		If _ctl_param Is Nothing = False Then
			_ctl_param.Visible = False
		End If

	End Sub

	''' <summary>
	''' Configurer le formulaire pour l'affichage
	''' </summary>
	''' <remarks></remarks>
	''' <history></history>
	Private Sub f_Formulaire_Configurer_Liaisons()
		Dim posTop As Integer = 19
		Dim oclaGestionConfigEntiteLiee As New claAppGestionConfigEntite(_oBag, _oPlanning)

		' On utilise la config d'entité pour s'assurer de l'existence de cette entité
		oclaGestionConfigEntiteLiee.Lecture_Seule = True

		For i As Integer = 1 To 9
			' Slot i always refers to entity number i. A slot is shown only when this entity flags
			' it and the configuration for entity i loads. Otherwise it is hidden.
			If _oclaConfigEntite.Enregistrement.Item("FLAG_LIAISON_ENTITE_" & i) Then
				If oclaGestionConfigEntiteLiee.Charger(i) Then
					f_Ajouter_Liaison(i, _
					posTop, _
					oclaGestionConfigEntiteLiee.Enregistrement.LABEL_ENTITE)
					posTop += 26
				Else
					f_Masquer_Liaison(i)
				End If
				' One configuration object is reused for every slot, so it is unloaded after each
				' one.
				oclaGestionConfigEntiteLiee.Decharger()
			Else
				f_Masquer_Liaison(i)
			End If
		Next

		_intHauteurZoneLiaison = posTop
	End Sub

	''' <summary>
	''' Afficher une liaison
	''' </summary>
	''' <param name="p_intNumParam">Numero du paramètre</param>
	''' <param name="p_intPosition">Position de l'élément dans le formulaire</param>
	''' <param name="p_strLabelParam">Label du paramètre</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  02/10/2008	Programmation initiale
	'''  31/03/2009	Modifié - Utilisation de p_strLabelParam dans txt_libelle_liaison.Label
	'''  17/04/2009	Modifié - Utilisation de p_strLabelParam dans txt_cod_liaison.Label et ajout de code permettant de savoir si l'entite liée est précisée ou non
	''' </history>
	Private Sub f_Ajouter_Liaison(ByVal p_intNumParam As Integer, _
	 ByVal p_intPosition As Integer, _
	 ByVal p_strLabelParam As String)
		Dim txt_cod_liaison As VSTextBox
		Dim txt_libelle_liaison As VSTextBox

		txt_cod_liaison = grp_Liaison.Controls("txt_Code_Liaison_" & p_intNumParam)
		If txt_cod_liaison Is Nothing = False Then
			txt_cod_liaison.Top = p_intPosition
			txt_cod_liaison.LabelText = p_strLabelParam
		End If
		txt_cod_liaison.ReadOnly = Not _blnModificationLiaison

		txt_libelle_liaison = grp_Liaison.Controls("txt_Lib_Liaison_" & p_intNumParam)
		If txt_libelle_liaison Is Nothing = False Then
			txt_libelle_liaison.Top = p_intPosition
		End If
		txt_libelle_liaison.RbtnEnabled = _blnModificationLiaison
		txt_libelle_liaison.ReadOnly = True


	End Sub

	''' <summary>
	''' Masquer une liaison
	''' </summary>
	''' <param name="p_intNumParam">Numero du paramètre</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  02/10/2008	Programmation initiale
	''' </history>
	Private Sub f_Masquer_Liaison(ByVal p_intNumParam As Integer)
		Dim txt_cod_liaison As VSTextBox
		Dim txt_libelle_liaison As VSTextBox

		txt_cod_liaison = grp_Liaison.Controls("txt_Code_Liaison_" & p_intNumParam)
		If txt_cod_liaison Is Nothing = False Then
			txt_cod_liaison.Visible = False
		End If

		txt_libelle_liaison = grp_Liaison.Controls("txt_Lib_Liaison_" & p_intNumParam)
		If txt_libelle_liaison Is Nothing = False Then
			txt_libelle_liaison.Visible = False
		End If
	End Sub

	''' <summary>
	''' Mémoriser les codes de liaisons
	''' </summary>
	''' <remarks></remarks>
	''' <history></history>
	Private Sub Formulaire_Memoriser_Cod_Liaison()
		Dim _ctl_Liaison As VSTextBox
		' SortedList.Add throws on a duplicate key, so the list is cleared before every refill.
		_tab_Cod_Liaison.Clear()

		For i As Integer = 1 To 9

			_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & i)
			If _ctl_Liaison Is Nothing = False Then
				_tab_Cod_Liaison.Add(i, _ctl_Liaison.BoxText)
			End If

		Next
	End Sub
	''' <summary>
	''' Enregistrer le détail en cours
	''' </summary>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  22/01/2009	Modifié ClasseGestion.Enregistrer
	'''  05/08/2009	Modifié - Nouvelle gestion de l'evenement Nouvelle_Liaison
	''' </history>
	Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As MsgBoxResult

		Dim rep As MsgBoxResult = MyBase.Formulaire_Saisie_Enregistrer(p_Confirmer)
		' Any result other than Ok from the base save is returned unchanged, and no event is
		' raised.
		If rep <> MsgBoxResult.Ok Then
			Return rep
		End If

		Dim _strLiaison As String
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_1
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_2
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_3
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_4
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_5
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_6
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_7
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_8
		_strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_9

		' Only a created record raises Nouvelle_Entite. A duplicated record does not.
		If _ModeSaisie = eModeSaisie.en_Creation Then
			RaiseEvent Nouvelle_Entite(Me, New EventNouvelleEntite(ClasseGestion.Enregistrement.COD_ENTITE, ClasseGestion.Enregistrement.NUM_ENTITE, ClasseGestion.Enregistrement.ItemArray))
		End If

		' Flag index 0 to 8 maps to slots 1 to 9. The flags are set by the picker and by the
		' nested detail window, and they stay set after saving.
		For i As Integer = 0 To 8
			If _tabModifLiaison(i) Then
				RaiseEvent Modification_Entite_Liee(Me, New EventDetailEntite(i + 1, _
				ClasseGestion.Enregistrement.COD_ENTITE_LIEE(i + 1), _
				_oclaConfigEntite.Enregistrement.NUM_ENTITE, _
				ClasseGestion.Enregistrement.COD_ENTITE))
			End If
		Next


		txt_Cod.Focus()

		Return MsgBoxResult.Ok

	End Function

	''' <summary>
	''' Valider la saisie
	''' </summary>
	''' <param name="p_strMessage">Retour du message</param>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  20/02/2009	Modifié
	''' </history>
	Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean

		Dim index As Integer = -1

		' The record is filled from the form first, so Valider checks what is currently on screen.
		Call f_Positionne_Donnees_Enregistrement()

		' Message events stay off during Valider, and the last message is handed back through
		' p_strMessage. Both branches switch them back on.
		ClasseGestion.Active_Evenement_Message = False

		If Not ClasseGestion.Valider(index) Then
			' Valider reports the failing field: 1 for the code, 2 for the label. Any other value
			' leaves focus where it is.
			Select Case index
				Case 1
					txt_Cod.Focus()
				Case 2
					txt_Lib.Focus()
			End Select

			ClasseGestion.Active_Evenement_Message = True
			p_strMessage = _oClassGestion.Dernier_Message
			Return False
		Else
			ClasseGestion.Active_Evenement_Message = True
			Return True
		End If

	End Function

	''' <summary>
	''' Déterminer si le formulaire contient des données modifiées
	''' </summary>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  07/03/2011	Modification de la détection des modifications - Si il y a eu des modifications sur les paramètres, alors on enregistre dans tous les cas 
	''' </history>
	Protected Overrides Function f_Controle_Modification() As Boolean
		txt_Cod.Validate()
		txt_Lib.Validate()
		If ClasseGestion.Enregistrement.COD_ENTITE <> txt_Cod.BoxText Then
			Return True
		End If
		If ClasseGestion.Enregistrement.LIB_ENTITE <> txt_Lib.BoxText Then
			Return True
		End If

		' An empty note pad still holds an RTF header, as the designer value shows. So when the
		' stored memo is blank, the plain text is tested instead of comparing RTF, which would
		' always differ.
		If ClasseGestion.Enregistrement.MEMO_ENTITE.Trim.Length = 0 AndAlso _
		 txt_Note.BoxText.Trim.Length > 0 Then
			'Cas ou la note n'est pas renseignée -> Correspond à txt_Note.BoxText <> String.Empty
			Return True
		ElseIf ClasseGestion.Enregistrement.MEMO_ENTITE.Trim.Length > 0 AndAlso _
		 ClasseGestion.Enregistrement.MEMO_ENTITE <> txt_Note.BoxRtf Then
			'Cas ou la note à été renseignée -> Correspond à txt_Note.BoxText <> ClasseGestion.Enregistrement.MEMO_ENTITE
			Return True
		End If


		' In creation or duplication, a colour change counts as a modification only while both
		' code and label are still blank.
		If _ModeSaisie = eModeSaisie.en_Creation Or _ModeSaisie = eModeSaisie.en_Duplication Then
			'Si on est en cours de creation, il ne faut pas que le changmenet de couleur soit pris en compte
			If txt_Cod.BoxText.Trim.Length = 0 AndAlso txt_Lib.BoxText.Trim.Length = 0 Then
				If ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then
					Return True
				End If
			End If
		ElseIf ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then
			Return True
		End If


		Dim _ctl_Liaison As VSTextBox
		' No txt_Code_Liaison_10 exists, so index 10 finds Nothing and is skipped.
		For index As Integer = 1 To 10
			_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & index)
			If _ctl_Liaison IsNot Nothing Then
				_ctl_Liaison.Validate()
				If ClasseGestion.Enregistrement.COD_ENTITE_LIEE(index) <> _ctl_Liaison.BoxText Then
					Return True
				End If
			End If
		Next

		Dim _ctl_Zp As ctlSaisieZoneParametrable
		For index As Integer = 1 To 10
			_ctl_Zp = pan_Milieu_Vide.Controls("ctl_Zp_" & index)
			If _ctl_Zp Is Nothing = False Then
				_ctl_Zp.Validate()
				If _ctl_Zp.ControleChangementDonnee(ClasseGestion.Enregistrement.DONNEE_PARAM(_ctl_Zp.Numero_Zone)) Then
					Return True
				End If
			End If
		Next

		Return False

	End Function

	''' <summary>
	''' Positionner les informations dans l'enregistrement
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

		txt_Cod.Validate()
		txt_Lib.Validate()

		' The code is written to the record only for a new or duplicated record. An existing
		' record keeps its code.
		If _ModeSaisie = eModeSaisie.en_Creation Or _ModeSaisie = eModeSaisie.en_Duplication Then
			ClasseGestion.Enregistrement.COD_ENTITE = txt_Cod.BoxText
		End If

		ClasseGestion.Enregistrement.COULEUR = txt_Couleur.BoxRoBackColor.ToArgb
		ClasseGestion.Enregistrement.LIB_ENTITE = txt_Lib.BoxText
		ClasseGestion.Enregistrement.MEMO_ENTITE = txt_Note.BoxRtf

		Dim _ctl_Liaison As VSTextBox
		For index As Integer = 1 To 9
			_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & index)
			If _ctl_Liaison Is Nothing = False Then
				_ctl_Liaison.Validate()
				ClasseGestion.Code_Entite_Liee(index) = _ctl_Liaison.BoxText
			End If
		Next

		Dim _ctl_Zp As ctlSaisieZoneParametrable
		For index As Integer = 1 To 10
			_ctl_Zp = pan_Milieu_Vide.Controls("ctl_Zp_" & index)
			If _ctl_Zp Is Nothing = False Then
				_ctl_Zp.Validate()
				' A parameter is written only when its control reports a change, so unchanged
				' stored values are left as they are.
				If _ctl_Zp.ControleChangementDonnee(ClasseGestion.Enregistrement.DONNEE_PARAM(index)) Then
					ClasseGestion.Enregistrement.DONNEE_PARAM(index) = _ctl_Zp.ToString
				End If
			End If
		Next

	End Sub

	''' <summary>
	''' Positionner les informations dans le formulaire
	''' </summary>
	''' <remarks>
	'''	06/04/2010	Correction problème #470 - Objet : ~ 
	''' </remarks>
	''' <history>
	'''  30/09/2008	Modifié-Ajout init paramétrage
	'''  09/03/2010	Modifié - Intégration des données en liaison
	'''  26/03/2010	Modifié - Correction Bug #388 : Problème d'affichage de libellé suivant la categorie entite liée
	''' </history>
	Protected Overrides Sub f_Positionne_Donnees_Formulaire()

		txt_Couleur.BoxRoBackColor = Drawing.Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)
		txt_Cod.BoxText = ClasseGestion.Enregistrement.COD_ENTITE
		txt_Lib.BoxText = ClasseGestion.Enregistrement.LIB_ENTITE
		txt_Note.BoxRtf = ClasseGestion.Enregistrement.MEMO_ENTITE

		' The code box is locked here. Formulaire_Agencer, which every caller runs afterwards,
		' sets its final read-only state, so keep that order.
		txt_Cod.ReadOnly = True

		Dim _ctl_param As ctlSaisieZoneParametrable
		Dim _ctl_Liaison As VSTextBox
		Dim _ctl_Liaison_Libelle As VSTextBox
		Dim str_cod_liaison As String
		For i As Integer = 1 To 9
			' Only slots enabled in the configuration are filled. The others are left untouched.
			If _oclaConfigEntite.Enregistrement.LIAISON_ENTITE(i) Then
				str_cod_liaison = ClasseGestion.Enregistrement.COD_ENTITE_LIEE(i)

				_ctl_Liaison_Libelle = grp_Liaison.Controls("txt_Lib_Liaison_" & i)
				_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & i)
				If _ctl_Liaison_Libelle Is Nothing = False AndAlso _
				str_cod_liaison.Trim.Length > 0 Then

					_ctl_Liaison_Libelle.BoxText = _oPlanning.dsEntite.ENTITE.GetLibelle(i, str_cod_liaison)
					_ctl_Liaison.BoxText = str_cod_liaison
					_ctl_Liaison.LbtnEnabled = True
				Else
					' If the record has no code but the box already holds one, the box is kept and
					' its label is looked up.
					If str_cod_liaison.Trim.Length = 0 And _ctl_Liaison.BoxText.Trim.Length > 0 Then
						'Gestion INTEGRATION
						str_cod_liaison = _ctl_Liaison.BoxText
						_ctl_Liaison_Libelle.BoxText = _oPlanning.dsEntite.ENTITE.GetLibelle(i, str_cod_liaison)
						_ctl_Liaison.LbtnEnabled = True
					Else
						_ctl_Liaison.BoxText = String.Empty
						_ctl_Liaison_Libelle.BoxText = String.Empty
						_ctl_Liaison.LbtnEnabled = False
					End If
				End If
			End If
		Next
		' The codes shown after loading are snapshotted here.
		Formulaire_Memoriser_Cod_Liaison()

		' All ten parameter controls receive a value, hidden ones included. Every control from
		' ctl_Zp_1 to ctl_Zp_10 must therefore exist.
		For i As Integer = 1 To 10
			_ctl_param = pan_Milieu_Vide.Controls("ctl_Zp_" & i)
			_ctl_param.Valeur = ClasseGestion.Enregistrement.DONNEE_PARAM(i)
		Next

	End Sub

#Region "-  CONTROLES "

#Region "-	txt_RbtnCouleur"

	''' <summary>
	''' Ouvrir le colorpicker pour modifier la couleur
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Private Sub Action_Ouvrir_ColorPicker()

		Dim frmTempPicker As New frmColorPicker
		frmTempPicker.StartPosition = FormStartPosition.CenterScreen
		frmTempPicker.ShowInTaskbar = False
		frmTempPicker.Formulaire_Configurer(_oPalette, txt_Couleur.BoxRoBackColor)
		' The colour changes only when the picker returns OK.
		If frmTempPicker.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			txt_Couleur.BoxRoBackColor = frmTempPicker.CouleurChoisie
		End If
		frmTempPicker.Dispose()

	End Sub

#End Region

#Region "- txt_cod_liaison_RbtlClick"

	''' <summary>
	''' Afficher la fenêtre de détail de l'entite en liaison
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  02/10/2008	Programmation initiale
	'''  19/11/2008	Modifié - Gestion de la valeurs de la liaison forcée
	'''  31/03/2009	Modifié - Modification des instructiosn de récupération de la couleur
	'''  22/04/2009	Modifié - Ajout de l'affectation _tab_Cod_Liaison(p_Num_Entite_Liaison)
	'''  31/08/2016	Modifié - Ajout de la position du formulaire frmDetailEntite (Left,Top).
	''' </history>
	Private Sub Action_Ouvrir_Fenetre_Detail_Liaison(ByVal p_Num_Entite_Liaison As Integer)

		Dim str_cod_liaison As String
		Dim index As Integer = p_Num_Entite_Liaison - 1
		If _FormulaireCharge = False Then
			Return
		End If

		' On verifie si un code a été précisé dans la zone
		str_cod_liaison = CType(grp_Liaison.Controls("txt_Code_Liaison_" & p_Num_Entite_Liaison), VSTextBox).BoxText
		If str_cod_liaison.Trim.Length = 0 Then
			Return
		End If

		Dim frm As New frmDetailEntite(_oBag, _oPlanning, Nothing, _oPalette)

		frm.Active_Modification_Liaisons = _blnModificationLiaison

		With frm
			.StartPosition = FormStartPosition.Manual
			' The nested window is offset by 30 px so that it cascades over this one.
			.Left = Me.Left + 30
			.Top = Me.Top + 30
		End With
		Dim _modeLiaison As eModeSaisie
		' A nested window is opened read-only when this one is read-only. Otherwise it opens in
		' modification, never in creation.
		If _ModeSaisie = eModeSaisie.en_Lecture Then
			_modeLiaison = eModeSaisie.en_Lecture
		Else
			_modeLiaison = eModeSaisie.en_Modification
		End If


		If frm.Formulaire_Configurer(_modeLiaison, p_Num_Entite_Liaison, str_cod_liaison) Then

			Dim strLiaison As String = String.Empty
			If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

				Select Case p_Num_Entite_Liaison
					Case 1
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_1
					Case 2
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_2
					Case 3
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_3
					Case 4
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_4
					Case 5
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_5
					Case 6
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_6
					Case 7
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_7
					Case 8
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_8
					Case 9
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_9
				End Select

				RaiseEvent Modification_Entite_Liee(Me, New EventDetailEntite(p_Num_Entite_Liaison, _
				 str_cod_liaison, _
				 ClasseGestion.Enregistrement.NUM_ENTITE, _
				  ClasseGestion.Enregistrement.COD_ENTITE))

				_tabModifLiaison(p_Num_Entite_Liaison - 1) = True
				CType(grp_Liaison.Controls("txt_Lib_Liaison_" & p_Num_Entite_Liaison), VSTextBox).BoxText = strLiaison
			End If

			' After the nested window closes, all nine label boxes are refreshed from
			' SUP_LIB_ENTITE_i, whatever the dialog result was.
			For intCursor As Integer = 1 To 9
				Select Case intCursor
					Case 1
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_1
					Case 2
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_2
					Case 3
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_3
					Case 4
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_4
					Case 5
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_5
					Case 6
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_6
					Case 7
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_7
					Case 8
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_8
					Case 9
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_9
				End Select

				CType(grp_Liaison.Controls("txt_Lib_Liaison_" & intCursor), VSTextBox).BoxText = strLiaison

			Next

		End If

		' The nested window's record is cancelled and unloaded, and the form is disposed on every
		' path, including when configuration failed.
		frm.ClasseGestion.Annuler()
		frm.ClasseGestion.Decharger()
		frm.Close()
		frm.Dispose()
		frm = Nothing
	End Sub

	''' <summary>
	''' Procéder à la validation de la liaison
	''' </summary>
	''' <param name="p_Num_Entite_Liaison">Numéro de la liaison</param>
	''' <remarks></remarks>
	''' <history>
	'''  02/10/2008	Programmation initiale
	'''  17/04/2009	Modifié - Si aucun code n'est saisi dans la zone alors passage du libellé associé à `libre
	''' </history>
	Private Function Action_Valider_Liaison(ByVal p_Num_Entite_Liaison As Integer, _
	  ByVal p_Muet As Boolean) As Boolean

		Dim oclaEntite As New claAppGestionEntite(_oBag, _oPlanning)
		Dim txt_cod_liaison As VSTextBox
		Dim txt_libelle_liaison As VSTextBox
		txt_cod_liaison = grp_Liaison.Controls("txt_Code_Liaison_" & p_Num_Entite_Liaison)
		txt_libelle_liaison = grp_Liaison.Controls("txt_Lib_Liaison_" & p_Num_Entite_Liaison)

		If txt_cod_liaison Is Nothing OrElse txt_libelle_liaison Is Nothing _
			 Then
			txt_cod_liaison.LbtnEnabled = False
			Return False
		End If

		' A blank code is a valid, empty liaison. Both boxes are cleared and the left button is
		' disabled.
		If txt_cod_liaison.BoxText.Trim.Length = 0 Then
			txt_cod_liaison.BoxText = ""
			txt_libelle_liaison.BoxText = ""
			txt_cod_liaison.LbtnEnabled = False
			Return True
		End If
		txt_cod_liaison.LbtnEnabled = True

		If txt_cod_liaison.BoxText.Trim.Length > 0 Then
			' The message handler is attached only when not silent and the box is not already
			' salmon. This way, an invalid code is reported once rather than on every focus
			' change.
			If p_Muet = False AndAlso txt_cod_liaison.BoxBackColor <> Color.Salmon Then
				AddHandler oclaEntite.Message_Court, AddressOf Message_Entite
			End If
			' An unknown code turns the box salmon and clears its label. The False result makes
			' the ValidatingValue handler cancel validation.
			If oclaEntite.Charger(p_Num_Entite_Liaison, txt_cod_liaison.BoxText) = False Then
				txt_libelle_liaison.BoxText = String.Empty
				txt_cod_liaison.BoxBackColor = Color.Salmon
				txt_cod_liaison.LbtnEnabled = False
				Action_Valider_Liaison = False
			Else
				If f_Positionne_Entites(oclaEntite) Then
					txt_libelle_liaison.BoxText = oclaEntite.Enregistrement.LIB_ENTITE
					Action_Valider_Liaison = True
				Else
					'message d'erreur : relation inpossible pour cette entité
					txt_libelle_liaison.BoxText = String.Empty
					txt_cod_liaison.LbtnEnabled = False
					Action_Valider_Liaison = False
				End If
				' The box returns to white whenever the entity loads, even if f_Positionne_Entites
				' refused the link.
				txt_cod_liaison.BoxBackColor = Color.White
			End If
			If p_Muet = False Then
				' The handler is removed under the same condition it was added.
				RemoveHandler oclaEntite.Message_Court, AddressOf Message_Entite
			End If
			Return Action_Valider_Liaison
		End If

		oclaEntite.Decharger()

	End Function

	''' <summary>
	''' Ouvre la fenetre de détail en liaison
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  19/11/2008	Modifié - Gestion de la liaison forcée
	''' </history>
	Private Sub txt_Cod_Liaison_LeftButtonClick(ByVal sender As Object, _
	 ByVal e As System.EventArgs) Handles txt_Code_Liaison_1.LeftButtonClick, _
								   txt_Code_Liaison_2.LeftButtonClick, _
								   txt_Code_Liaison_3.LeftButtonClick, _
								   txt_Code_Liaison_4.LeftButtonClick, _
								   txt_Code_Liaison_5.LeftButtonClick, _
								   txt_Code_Liaison_6.LeftButtonClick, _
								   txt_Code_Liaison_7.LeftButtonClick, _
								   txt_Code_Liaison_8.LeftButtonClick, _
								   txt_Code_Liaison_9.LeftButtonClick


		Dim vst As VSTextBox = CType(sender, VSTextBox)

		' The slot number is the last character of the control name. This only works while the
		' liaison slots run from 1 to 9, with single digits.
		Call Action_Ouvrir_Fenetre_Detail_Liaison(CInt(vst.Name.Substring(vst.Name.Length - 1, 1)))


	End Sub

	''' <summary>
	''' Ouvrir la fenêtre de sélection des couleurs
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  10/07/2008	Créé pour DP
	''' </history>
	Private Sub txt_Couleur_RightButtonClick(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick

		Call Action_Ouvrir_ColorPicker()

	End Sub

	''' <summary>
	''' Réinitialiser l'état initial de la couleur
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click

		' A white initial colour means no colour was chosen yet. The first click takes the next
		' available colour and makes it the new initial one, and later clicks restore it.
		If _Couleur_Initiale.ToArgb = Drawing.Color.White.ToArgb Then
			txt_Couleur.BoxRoBackColor = ClasseGestion.Get_Couleur_Suivante()
			_Couleur_Initiale = txt_Couleur.BoxRoBackColor
			Return
		End If

		If txt_Couleur.BoxRoBackColor <> _Couleur_Initiale Then
			txt_Couleur.BoxRoBackColor = _Couleur_Initiale
		End If

	End Sub

#End Region

#Region "- txt_Lib_Liaison_RightButtonClick"

	''' <summary>
	''' Contrôle si toutes les informations relatives au relations sont ok pour ajouter la relation
	''' </summary>
	''' <param name="p_Entite"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  19/11/2008	Modifié - Meilleure gestion de la dernière entité sélectionnable
	''' </history>
	Private Function f_Positionne_Entites(ByVal p_Entite As claAppGestionEntite) As Boolean

		Dim oclaConfigEntite As New claAppGestionConfigEntite(_oBag, _oPlanning)
		Dim indice As Integer
		Dim strLiaison As String
		' On utilise la config d'entité pour s'assurer de l'existence de cette entité
		oclaConfigEntite.Lecture_Seule = True

		If oclaConfigEntite.Charger(p_Entite.Enregistrement.NUM_ENTITE) = False Then
			Return False
		End If


		'Verification si cette entité accepte une liaison avec l'entité cliquée
		If ClasseGestion.Enregistrement.COD_ENTITE_LIEE(p_Entite.Enregistrement.NUM_ENTITE) = p_Entite.Enregistrement.COD_ENTITE Then
			'Pas ajout dans la bdd car deja la
			Return True
		End If


		' Walk down from the linked entity's number to 1. Each slot flagged both by this entity's
		' configuration and by the linked entity's configuration takes the linked entity's own
		' link code. For example, linking an entity of number 3 can fill slots 3, 2 and 1.
		indice = p_Entite.Enregistrement.NUM_ENTITE
		While indice >= 1
			If _oclaConfigEntite.Enregistrement.Item("FLAG_LIAISON_ENTITE_" & indice) And _
			 oclaConfigEntite.Enregistrement.Item("FLAG_LIAISON_ENTITE_" & indice) Then


				ClasseGestion.Enregistrement.Item("COD_ENTITE_LIEE_" & indice) = p_Entite.Enregistrement.Item("COD_ENTITE_LIEE_" & indice)

				strLiaison = String.Empty

				Select Case indice
					Case 1
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_1
					Case 2
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_2
					Case 3
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_3
					Case 4
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_4
					Case 5
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_5
					Case 6
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_6
					Case 7
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_7
					Case 8
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_8
					Case 9
						strLiaison = ClasseGestion.Enregistrement.SUP_LIB_ENTITE_9
				End Select

				CType(grp_Liaison.Controls("txt_Lib_Liaison_" & indice), VSTextBox).BoxText = strLiaison
				CType(grp_Liaison.Controls("txt_Code_Liaison_" & indice), VSTextBox).BoxText = CType(ClasseGestion.Enregistrement.Item("COD_ENTITE_LIEE_" & indice), String)
				CType(grp_Liaison.Controls("txt_Code_Liaison_" & indice), VSTextBox).LbtnEnabled = True

			End If
			indice -= 1
		End While

		'Dans le cas ou la dernière entité renseignée retombe sur une entité qui accepte le meme type de liaison
		indice = p_Entite.Enregistrement.NUM_ENTITE + 1
		' Every slot above the linked entity's number that this entity uses is cleared, in the
		' record and on screen. For example, linking an entity of number 3 empties slots 4 to 9.
		While indice <= 9
			If _oclaConfigEntite.Enregistrement.Item("FLAG_LIAISON_ENTITE_" & indice) Then
				ClasseGestion.Enregistrement.Item("COD_ENTITE_LIEE_" & indice) = String.Empty
				ClasseGestion.Enregistrement.Item("SUP_LIB_ENTITE_" & indice) = String.Empty
				CType(grp_Liaison.Controls("txt_Lib_Liaison_" & indice), VSTextBox).BoxText = String.Empty
				CType(grp_Liaison.Controls("txt_Code_Liaison_" & indice), VSTextBox).BoxText = String.Empty
				CType(grp_Liaison.Controls("txt_Code_Liaison_" & indice), VSTextBox).LbtnEnabled = False
			End If
			indice += 1
		End While

		oclaConfigEntite.Decharger()

		Return True
	End Function

	''' <summary>
	''' Afficher le picker de sélection pour la liaison
	''' </summary>
	''' <param name="p_numZone"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  19/11/2008	Modifié - Gestion du filtre string.empty dans le cas d'une liaison
	''' </history>
	Private Sub Action_Ouvrir_Picker_Liaison(ByVal p_numZone As Integer)

		Dim frmTempPicker As New frmPickerCodeLib(_oBag)
		Dim oclaConfigEntite As New claAppGestionConfigEntite(_oBag, _oPlanning)
		Dim oclaConfigEntiteLiaison As New claAppGestionConfigEntite(_oBag, _oPlanning)

		oclaConfigEntite.Lecture_Seule = True
		oclaConfigEntiteLiaison.Lecture_Seule = True

		If _FormulaireCharge = False Then
			Return
		End If

		With frmTempPicker
			'Récupération du code de base 

			.ds_ListeCodes = _oPlanning.dsEntite
			.Nom_DataTable = _oPlanning.dsEntite.ENTITE.TableName
			.Nom_Colonne_Code = _oPlanning.dsEntite.ENTITE.COD_ENTITEColumn.ColumnName
			.Nom_Colonne_Libelle = _oPlanning.dsEntite.ENTITE.LIB_ENTITEColumn.ColumnName
			Dim _ctl_Liaison As VSTextBox
			Dim _ctl_Liaison_Libelle As VSTextBox

			_ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & p_numZone)
			_ctl_Liaison_Libelle = grp_Liaison.Controls("txt_Lib_Liaison_" & p_numZone)
			If _ctl_Liaison Is Nothing Or _ctl_Liaison_Libelle Is Nothing Then
				Return
			End If

			.Largeur_Colonne_Code = _ctl_Liaison.Width - _ctl_Liaison.BoxWidth
			' f_Ajoute_Element_Picker reads the entity number back out of this exact text, so keep
			' the "NUM_ENTITE = n" format in step with it.
			.FiltreGrille = "NUM_ENTITE = " & p_numZone
			.SelectionMultiplePermise = False
			.Options_Visible = False
			If oclaConfigEntite.Charger(p_numZone) Then
				.Titre_Colonne_Code = oclaConfigEntite.Enregistrement.LABEL_COD_ENTITE
				.Titre_Colonne_Libelle = oclaConfigEntite.Enregistrement.LABEL_LIB_ENTITE
				.Titre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1569", "Liste de sélection de '%1'", oclaConfigEntite.Enregistrement.LABEL_ENTITE)


				For i As Integer = 1 To p_numZone
					If oclaConfigEntiteLiaison.Charger(i) AndAlso CType(oclaConfigEntite.Enregistrement.Item("FLAG_LIAISON_ENTITE_" & i), Boolean) Then

						Dim ctl_Liaison As VSTextBox
						Dim ctl_Liaison_Libellle As VSTextBox
						ctl_Liaison = grp_Liaison.Controls("txt_Code_Liaison_" & i)
						ctl_Liaison_Libellle = grp_Liaison.Controls("txt_Lib_Liaison_" & i)
						Dim strLib_ctl_lib As String = String.Empty
						If ctl_Liaison Is Nothing = False Then
							Dim oclaGestionEntiteLiee As New claAppGestionEntite(_oBag, _oPlanning)
							oclaGestionEntiteLiee.Lecture_Seule = True
							If oclaGestionEntiteLiee.Charger(i, ctl_Liaison.BoxText) Then
								ctl_Liaison_Libellle.BoxText = oclaGestionEntiteLiee.Libelle
								strLib_ctl_lib = ctl_Liaison_Libellle.BoxText
							End If

							' The record's link i is overwritten with the box text before the
							' picker is shown, even if the picker is then cancelled.
							ClasseGestion.Enregistrement.COD_ENTITE_LIEE(i) = ctl_Liaison.BoxText

							oclaGestionEntiteLiee.Decharger()
							oclaGestionEntiteLiee = Nothing

							.Ajoute_Filtre_Code_Libelle(i, _
							ctl_Liaison.LabelText, _
							"COD_ENTITE_LIEE_" & i, _
							"", _
							oclaConfigEntiteLiaison.Enregistrement.LABEL_COD_ENTITE, _
							oclaConfigEntiteLiaison.Enregistrement.LABEL_LIB_ENTITE, _
							ctl_Liaison.BoxText, strLib_ctl_lib, "")

						End If

						' Options are shown only when at least one earlier slot produced a filter.
						.Options_Visible = True
					End If

					oclaConfigEntiteLiaison.Decharger()
				Next
			End If

			oclaConfigEntite.Decharger()

			Dim oRectangleBoiteSaisie As Rectangle = _ctl_Liaison_Libelle.RectangleToScreen(_ctl_Liaison_Libelle.ClientRectangle)
			' The picker opens at the label box's screen position, shifted right by its width
			' minus 16. For a box 180 px wide, that is 164 px.
			oRectangleBoiteSaisie.X += _ctl_Liaison_Libelle.Width - 16
			frmTempPicker.Location = oRectangleBoiteSaisie.Location

			frmTempPicker.Code_Initial = _ctl_Liaison.BoxText

			frmTempPicker.Autorise_Ajout = True

			AddHandler frmTempPicker.Ajoute_Element, AddressOf f_Ajoute_Element_Picker


			.Formulaire_Configurer()
			If frmTempPicker.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				' Single selection is set, so only the first chosen code is used.
				If frmTempPicker._Code_Choisi.Length > 0 Then
					_ctl_Liaison.BoxText = frmTempPicker._Code_Choisi(0)
					_ctl_Liaison_Libelle.BoxText = frmTempPicker._Libelle_Choisi(0)
					Action_Valider_Liaison(p_numZone, False)

					'Des modifications ont été apportées à cette liaison
					_tabModifLiaison(p_numZone - 1) = True

				End If
			Else
				' On cancel, focus goes back to the code box.
				_ctl_Liaison.Focus()
			End If

			.Dispose()

		End With

	End Sub

#End Region

#Region "- txt_Lib_Liaison_RightButtonClick"

	''' <summary>
	''' Afficher le picker de sélection pour la liaison
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Private Sub txt_Lib_Liaison_RightButtonClick(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles txt_Lib_Liaison_1.RightButtonClick, _
								  txt_Lib_Liaison_2.RightButtonClick, _
								  txt_Lib_Liaison_3.RightButtonClick, _
								  txt_Lib_Liaison_4.RightButtonClick, _
								  txt_Lib_Liaison_5.RightButtonClick, _
								  txt_Lib_Liaison_6.RightButtonClick, _
								  txt_Lib_Liaison_7.RightButtonClick, _
								  txt_Lib_Liaison_8.RightButtonClick, _
								  txt_Lib_Liaison_9.RightButtonClick

		Dim vst As VSTextBox = CType(sender, VSTextBox)

		' Same rule as the code boxes: the last character of the name is the slot number, so only
		' slots 1 to 9 parse correctly.
		Dim strNumLiaison As String = vst.Name.Substring(vst.Name.Length - 1, 1)
		Dim intNumLiaison As Integer = Integer.Parse(strNumLiaison)

		Action_Ouvrir_Picker_Liaison(intNumLiaison)

	End Sub

#End Region

#Region "- txt_Lib_Liaison_Validated"

	''' <summary>
	''' Valider le code de la liaison
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Private Sub txt_Code_Liaison_Validated(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles txt_Code_Liaison_1.Validated, _
								   txt_Code_Liaison_2.Validated, _
								   txt_Code_Liaison_3.Validated, _
								   txt_Code_Liaison_4.Validated, _
								   txt_Code_Liaison_5.Validated, _
								   txt_Code_Liaison_6.Validated, _
								   txt_Code_Liaison_7.Validated, _
								   txt_Code_Liaison_8.Validated, _
								   txt_Code_Liaison_9.Validated



		Dim vst As VSTextBox = CType(sender, VSTextBox)
		Dim intNumLiaison As Integer
		' Val of the last name character gives the slot number, 1 to 9.
		intNumLiaison = Val(vst.Name.Substring(vst.Name.Length - 1, 1))

		Action_Valider_Liaison(intNumLiaison, False)


	End Sub

#End Region

#Region "- txt_Lib_Liaison_Validating"


	''' <summary>
	''' Valider la validité du code de la liaison 
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	Private Sub txt_Code_Liaison_1_Validating(ByVal sender As System.Object, _
	 ByVal e As VSCancelEventArgs) Handles txt_Code_Liaison_1.ValidatingValue, _
																txt_Code_Liaison_2.ValidatingValue, _
																txt_Code_Liaison_3.ValidatingValue, _
																txt_Code_Liaison_4.ValidatingValue, _
																txt_Code_Liaison_5.ValidatingValue, _
																txt_Code_Liaison_6.ValidatingValue, _
																txt_Code_Liaison_7.ValidatingValue, _
																txt_Code_Liaison_8.ValidatingValue, _
																txt_Code_Liaison_9.ValidatingValue


		If TypeOf sender Is VSTextBox = False Then
			Return
		End If
		Dim vst As VSTextBox = CType(sender, VSTextBox)
		Dim intNumLiaison As Integer
		intNumLiaison = Val(vst.Name.Substring(vst.Name.Length - 1, 1))

		If Not Action_Valider_Liaison(intNumLiaison, False) Then
			e.Cancel = True
		End If

	End Sub

#End Region

#Region "- Message_Entite"

	''' <summary>
	''' Message métier de la classe métier Entite
	''' </summary>
	''' <param name="p_strMessage"></param>
	''' <param name="p_strTitre"></param>
	''' <param name="p_Boutons"></param>
	''' <param name="p_Icon"></param>
	''' <param name="p_arg"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  14/02/2009	Modifié - Adaptation à la nouvelle gestion des erreurs
	''' </history>
	Private Sub Message_Entite(ByVal p_strMessage As String, _
	 ByVal p_strTitre As String, _
	 ByVal p_Boutons As MessageBoxButtons, _
	 ByVal p_Icon As MessageBoxIcon, _
	 ByRef p_arg As AppGestionArg)
		' The user's button choice goes back to the business class through p_arg.Retour.
		p_arg.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
	End Sub

#End Region

#End Region


	Private _blnLostFocus As Boolean
	Private Sub frmDetailEntite_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
		' Focus is forced onto the code box only when activation does not follow a Deactivate.
		' Returning from another window keeps the user's focus.
		If _blnLostFocus = False Then
			txt_Cod.Focus()

		End If
		_blnLostFocus = False
	End Sub

	Private Sub ongr_Ressource_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ongr_Ressource.SelectedIndexChanged
		If ongr_Ressource.SelectedTab Is ong_Memo Then
			txt_Note.Select()
			txt_Note.Focus()
			' The caret is placed at the end of the notes text.
			txt_Note.VsRichTextBox1.SelectionStart = txt_Note.BoxText.Length
		End If
	End Sub

	Private Sub frmDetailEntite_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Deactivate
		_blnLostFocus = True
	End Sub

	''' <summary>
	''' Afficher la fenêtre de détail en vue d'une création
	''' </summary>
	''' <param name="p_strCode">Code de la nouvelle entité</param>
	''' <param name="p_strLib">Libelle de la nouvelle entité</param>
	''' <returns></returns>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''  	05/08/2009	Programmation initiale
	''' </history>
	Private Function f_Affiche_Nouvelle_Entite(ByRef p_strCode As String, _
	 ByRef p_strLib As String, _
	 ByVal p_Num_Entite As Integer) As Boolean

		Dim ofrmDetailEntite As New frmDetailEntite(_oBag, _oPlanning, Nothing, New claPaletteDP)
		Dim result As Boolean = False
		' The new entity is forced onto the nearest lower slot that is active in this
		' configuration. For example, when creating number 4 with slot 3 inactive and slot 2
		' active, slot 2 is forced with the current code.
		If p_Num_Entite > 1 Then
			For i As Integer = p_Num_Entite - 1 To 1 Step -1
				If _oclaConfigEntite.Get_Liaison_Active(i) Then
					ofrmDetailEntite.Cod_Liaison_Force = ClasseGestion.Code_Entite_Liee(i)
					ofrmDetailEntite.Num_Liaison_Force = i
					Exit For
				End If
			Next

		End If


		ofrmDetailEntite.Masque_Suivant = True

		If ofrmDetailEntite.Formulaire_Configurer(eModeSaisie.en_Creation, p_Num_Entite, Nothing) Then
			If ofrmDetailEntite.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
				p_strCode = ofrmDetailEntite.ClasseGestion.Code
				p_strLib = ofrmDetailEntite.ClasseGestion.Libelle
				result = True
			End If
		End If

		' The new record is cancelled only after its code and label have been read. The ByRef
		' outputs are filled only on OK.
		ofrmDetailEntite.ClasseGestion.Annuler()
		ofrmDetailEntite.Dispose()
		ofrmDetailEntite = Nothing

		Return result
	End Function

	''' <summary>
	''' Action lorsque l'on clique sur nouveau dans le CodeLib
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	'''	05/08/2009	Création
	''' </history>
	Private Sub f_Ajoute_Element_Picker(ByRef sender As Object, ByRef e As EventArgs)
		Dim frmTempPicker As frmPickerCodeLib = CType(sender, frmPickerCodeLib)

		Dim index As Integer
		Dim strCode As String = String.Empty
		Dim strLib As String = String.Empty
		' The filter text is always "NUM_ENTITE = " followed by the number, as built in
		' Action_Ouvrir_Picker_Liaison. If that format changes, this parsing must change with it.
		' A filter without this text does nothing.
		index = frmTempPicker.FiltreGrille.IndexOf("NUM_ENTITE =")

		If index < 0 Then
			Return
		End If

		Dim Num_Planning As String
		' The number starts 13 characters after the match. For example, "NUM_ENTITE = 7" has
		' length 14, so one digit is taken. "NUM_ENTITE = 12" has length 15, so two digits are
		' taken. Anything shorter gives "zz", which is not numeric, so no window opens.
		If frmTempPicker.FiltreGrille.Length >= index + 15 Then
			Num_Planning = frmTempPicker.FiltreGrille.Substring(index + 13, 2)
		ElseIf frmTempPicker.FiltreGrille.Length = index + 14 Then
			Num_Planning = frmTempPicker.FiltreGrille.Substring(index + 13, 1)
		Else
			Num_Planning = "zz"
		End If

		' The picker receives a new element only if a numeric entity number was found and the
		' creation window returned OK.
		If IsNumeric(Num_Planning) AndAlso f_Affiche_Nouvelle_Entite(strCode, strLib, CInt(Num_Planning)) Then
			frmTempPicker.Nouvel_Element(strCode, strLib)
		End If
	End Sub

End Class
