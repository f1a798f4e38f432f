' Edits a week template record: a label, a color and, for each of the seven days, either a
' standard day type, a week-specific schedule, or nothing. The form hands every record change to
' claAppGestionSemaine through ClasseGestion (Definit_Jour, Valider, Annuler). After each change,
' f_Charger_Semaine_Courante rebuilds the whole week display from the record and its parent
' JOUR_TYPE rows. Per-day controls are found by name with a 0-based suffix, while record columns
' and helpers use 1-based day numbers, so each lookup subtracts one. Setting a day checkbox in
' code fires CheckedChanged, so the shared flag _blnCheckEnCours is held around such changes to
' keep the handlers from opening pickers again.
Imports DirectPlanning.DBManagement
Imports DirectPlanning.AppLayer
Imports CalreVo.Kernel
Imports CalreVo.Controls

' <Refonte 2010-01>
Public Class frmDetailSemaineTypeV2
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

#Region "Déclarations"
    ''' <summary>
    ''' Application color palette handed to the color picker, which offers its colors for the week
    ''' color.
    ''' </summary>
    Private _oPalette As claPaletteDP
    ''' <summary>
    ''' Week template category; the setter accepts only 1 or 2 and keeps the old value otherwise, so
    ''' it starts at 1.
    ''' </summary>
    Private _intCategorie As Integer
    ''' <summary>
    ''' Re-entrancy guard shared by every routine that checks or unchecks the day checkboxes in
    ''' code; while it is True both CheckedChanged handlers return at once instead of opening a
    ''' picker.
    ''' </summary>
    Private _blnCheckEnCours As Boolean
    ''' <summary>
    ''' One tooltip instance reused for all seven day color swatches; calling SetToolTip again on a
    ''' swatch replaces its previous text.
    ''' </summary>
    Private _toolTip As New ToolTip

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Builds the form for a week template, then sets the fields the base detail form relies on:
    ''' the title word, the name of the column used as the record label, and the management object
    ''' that owns the SEMAINE_TYPE record.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, _
                   ByRef p_oPlanning As ClaAppPlanning, _
                   ByRef p_frmListeParent As DirectPlanning.WinLayer.frmAdvListeRoot)

        ' The base constructor runs first because the later lines read _oBag and _oPlanning, which
        ' it receives.
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)

        Me.InitializeComponent()

        '---- Palette de couleurs de l'application (allant de la rubrique couleur de la semaine type )
        Me._oPalette = New claPaletteDP()
        ' The palette is converted once here and reused each time the color picker opens.
        Me._oPalette.Transforme()
        Me._intCategorie = 1  ' Par defaut : semaine type standard

        ' *** Initialier les propriétés du frm de saisie

        ' Titre
        Me._strTitreFenetre = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0809", "Semaine type", New String() {}) 'Semaine type
        'Champ du nom 
        Me._strNomChampCode = Me._oPlanning.dsCalendrier.SEMAINE_TYPE.LIB_SEMAINE_TYPEColumn.ColumnName

        '--- Classe de gestion
        Me._oClassGestion = New claAppGestionSemaine(Me._oBag, Me._oPlanning)
    End Sub


#End Region

#Region "Propriétés"

    Public ReadOnly Property ClasseGestion() As claAppGestionSemaine
        Get
            ' The base field has a general type; the cast holds because the constructor stores a
            ' claAppGestionSemaine there.
            Return CType(Me._oClassGestion, claAppGestionSemaine)
        End Get
    End Property

    ''' <summary>
    ''' Accéder à la catégorie des semaines types : standard 
    ''' </summary>
    Public Property Categorie() As Integer
        Get
            Return Me._intCategorie
        End Get
        Set(ByVal value As Integer)
            ' Values other than 1 and 2 are ignored rather than rejected, so a caller passing an
            ' out-of-range category gets no error and no change.
            If (value = 1 Or value = 2) Then
                Me._intCategorie = value
            End If
        End Set
    End Property

#End Region

#Region "Procédures héritées"

    ''' <summary>
    ''' Opens the form in a given mode and loads data. Creation initialises a blank record, then
    ''' clears the week grid; Duplication copies the week whose code is passed; any other mode loads
    ''' that code. Returns False when the base configuration fails or the load was cancelled, and in
    ''' that case localisation and layout are skipped.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_StrCodeSemaine As Object = Nothing) As Boolean
        If MyBase.Formulaire_Configurer(p_Mode, p_StrCodeSemaine) = False Then Return False

        '---- Charger le formulaire
        If (p_Mode = eModeSaisie.Creation) Then
            Me.Formulaire_Saisie_Initialiser()
            Me.f_Efface_Semaine_Courante()

        ElseIf (p_Mode = eModeSaisie.Duplication) Then
            Me.Formulaire_Saisie_Dupliquer(CStr(p_StrCodeSemaine))

        Else
            Me.Formulaire_Saisie_Charger(p_StrCodeSemaine)
        End If

        '---- Le chargement a-t-il réussi ?
        If Me._Btn_Escape_clic = True Then
            ' The load routines report a failed or cancelled load through _Btn_Escape_clic rather
            ' than a return value, so it is tested right after loading.
            Return False
        End If

        '---- Positionnement
        Me.Formulaire_Localiser()
        ' Localisation runs first so the texts are in place before the buttons and read-only state
        ' are set.
        Me.Formulaire_Agencer()

        ' A zero delay makes the swatch tooltips appear as soon as the pointer rests on a swatch.
        Me._toolTip.AutomaticDelay = 0

        ' *** Formulaire chargé
        Me._FormulaireCharge = True

        '---- Balayage de controle 
        If (Me.txt_Libelle.CanFocus()) Then Me.ActiveControl = Me.txt_Libelle

        Return True
    End Function

    ''' <summary>
    ''' In Creation or Duplication, the management object holds a record that was never saved.
    ''' Annuler discards it before the base form closes, so abandoning leaves no half-created week.
    ''' Modification and Consultation leave the record to the base handling.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Abandonner()
        If Me._ModeSaisie = eModeSaisie.Creation Or Me._ModeSaisie = eModeSaisie.Duplication Then
            '---- Annuler la saisie 
            Me.ClasseGestion.Annuler()
        End If

        MyBase.Formulaire_Saisie_Abandonner()
    End Sub

    ''' <summary>
    ''' Localises the fixed texts. Label lbl_Jour{i} uses DayOfWeek(i + 1) for i from 0 to 5 and
    ''' Sunday for i = 6, because DayOfWeek counts Sunday as 0: i = 0 gives Monday (1), i = 5 gives
    ''' Saturday (6). The two checkbox captions of a day are set only when that day's lbl_Jour label
    ''' exists.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        '2- Les libellés :
        For i As Integer = 0 To 6
            'Noms des jours 
            If (Me.Controls.Item("lbl_Jour" & i.ToString) IsNot Nothing) Then
                If i = 6 Then ' Dimanche
                    Me.Controls.Item("lbl_Jour" & i.ToString).Text = _oBag.Local.DateTimeInfo.GetDayName(DayOfWeek.Sunday)
                Else
                    Me.Controls.Item("lbl_Jour" & i.ToString).Text = _oBag.Local.DateTimeInfo.GetDayName(CType(i + 1, DayOfWeek))
                End If

                CType(Me.Controls.Item("chk_JourType" & i.ToString), VSCheckBox).LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1515", "Jour type :", New String() {})
                CType(Me.Controls.Item("chk_HoraireX" & i.ToString), VSCheckBox).LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1516", "Horaire spécifique :", New String() {})
            End If
        Next

        Me.btn_JoursType.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1513", "Jours types...", New String() {})
        Me.lin_Haut.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1511", "Jours travaillés", New String() {})

        Me.txt_Libelle.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1524", "Désignation :", New String() {})   ' Designation :

        ' Short day names for the headers above the swatch row, Monday first, matching pic_Coul_J1
        ' to pic_Coul_J7.
        Me.lbl_J1.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3221", "Lun.", New String() {})  'Lundi
        Me.lbl_J2.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3222", "Mar.", New String() {})  'Mardi
        Me.lbl_J3.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3223", "Mer.", New String() {})  'Mercredi
        Me.lbl_J4.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3224", "Jeu.", New String() {})  'Jeudi
        Me.lbl_J5.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3225", "Ven.", New String() {})  'Vendredi
        Me.lbl_J6.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3226", "Sam.", New String() {})  'Samedi
        Me.lbl_J7.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3227", "Dim.", New String() {})  'Dimanche

        Me.txt_Couleur.LabelText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0677", "Couleur", New String() {})  ' "couleur"

    End Sub

    ''' <summary>
    ''' Puts the edit icon on the seven specific-schedule buttons. In Consultation only the label
    ''' box is made read-only here; the day checkboxes are disabled later by
    ''' f_Charger_Semaine_Courante.
    ''' </summary>
    Protected Overrides Sub Formulaire_Agencer()
        ''---- Modifier jour type
        Me.btn_HoraireX0.Image = My.Resources.Images.data_modifier16
        Me.btn_HoraireX1.Image = My.Resources.Images.data_modifier16
        Me.btn_HoraireX2.Image = My.Resources.Images.data_modifier16
        Me.btn_HoraireX3.Image = My.Resources.Images.data_modifier16
        Me.btn_HoraireX4.Image = My.Resources.Images.data_modifier16
        Me.btn_HoraireX5.Image = My.Resources.Images.data_modifier16
        Me.btn_HoraireX6.Image = My.Resources.Images.data_modifier16

        ''---- Consultation, on bloque tous les controles.
        If (Me._ModeSaisie = eModeSaisie.Consultation) Then
            txt_Libelle.ReadOnly = True
        End If

    End Sub

    ''' <summary>
    ''' Builds the window caption from the mode. It does nothing when no label column name is set,
    ''' no management object exists or the record is not loaded, because Modification and
    ''' Consultation read LIB_SEMAINE_TYPE from the record. Duplication shows Code_Dupliquer
    ''' instead. Example: in Modification, a week labelled Standard gives the template with %1 = the
    ''' title word and %2 = Standard.
    ''' </summary>
    Protected Overrides Sub Formulaire_Gestion_Titre()
        If (Me._strNomChampCode.Trim.Length > 0) Then
            If (Me._oClassGestion Is Nothing) Then Exit Sub
            If (Me._oClassGestion.EstCharger = False) Then Exit Sub

            '--- Selon chaque mode d'ouverture 
            Select Case (Me._ModeSaisie)

                Case eModeSaisie.Creation
                    '--- Parametrage
                    Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, _
                                                     "_#0105", _
                                                     "Création : %1", _
                                                     New String() {Me._strTitreFenetre})

                Case eModeSaisie.Modification
                    Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, _
                                                     "_#1521", _
                                                     "Modification : %1 < %2 >", _
                                                     New String() {Me._strTitreFenetre, Me._oClassGestion.Enregistrement.Item("LIB_SEMAINE_TYPE").ToString})

                Case eModeSaisie.Duplication
                    Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, _
                                                     "_#1522", _
                                                     "Duplication : %1 < %2 >", _
                                                     New String() {Me._strTitreFenetre, Me._oClassGestion.Code_Dupliquer})

                Case eModeSaisie.Consultation
                    Me.Text = Me._oBag.Local.GetText(My.Resources.ID_RES, _
                                                     "_#1523", _
                                                     "Consultation : %1 < %2 >", _
                                                     New String() {Me._strTitreFenetre, Me._oClassGestion.Enregistrement.Item("LIB_SEMAINE_TYPE").ToString})
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Validates before saving. The form values are first copied into the record, so the management
    ''' object checks what the user typed rather than the loaded values. Message events are switched
    ''' off during Valider, so the error text comes back through p_strMessage from Dernier_Message
    ''' instead of being raised. They are switched back on in both outcomes.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        Me.f_Positionne_Donnees_Enregistrement()

        Dim intChamp As Integer = -1
        '--- Gestion saisie du libelle via la classe de gestion 
        Me.ClasseGestion.Active_Evenement_Message = False

        If (Me.ClasseGestion.Valider(intChamp) = False) Then
            ' intChamp reports which field failed. Only 2 is handled here: it moves focus to the
            ' label box, and other values leave focus where it was.
            Select Case intChamp
                Case 2
                    Me.txt_Libelle.Focus()

            End Select
            Me.ClasseGestion.Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message
            Return False
        End If

        '-- Restitution message
        Me.ClasseGestion.Active_Evenement_Message = True
        Return True
    End Function

    ''' <summary>
    ''' Copies the record into the form. The grid is cleared first so no day keeps values from an
    ''' earlier record; then label and color are set, then every day is redrawn. COULEUR holds a
    ''' packed ARGB value, the inverse of the ToArgb conversion in
    ''' f_Positionne_Donnees_Enregistrement.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        If (Me.ClasseGestion.Enregistrement Is Nothing) Then Exit Sub
        Me.f_Efface_Semaine_Courante()

        Me.txt_Libelle.Text = Me.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE

        '--- Aff couleur 
        Me.txt_Couleur.BoxRoBackColor = Color.FromArgb(Me.ClasseGestion.Enregistrement.COULEUR)

        '--- Ajout des jours de la semaine 
        Me.f_Charger_Semaine_Courante()
    End Sub

    ''' <summary>
    ''' Tells the base form whether there are unsaved changes. Label and color are compared with the
    ''' record because they reach it only at validation. Day changes go straight into the record
    ''' through Definit_Jour, so EstModifie detects those instead.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean
        '--- Supp des espaces
        If (Me.txt_Libelle.Text <> Me.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE) Then Return True
        If (Me.txt_Couleur.BoxRoBackColor <> Color.FromArgb(Me.ClasseGestion.Enregistrement.COULEUR)) Then Return True

        If (Me.ClasseGestion.EstModifie) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Writes label and color back to the record. ToArgb packs alpha into the top byte, so opaque
    ''' colors come out negative: opaque white is stored as -1, and Color.FromArgb(-1) reads it back
    ''' as white.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        If (Me.ClasseGestion.Enregistrement Is Nothing) Then Exit Sub

        Me.ClasseGestion.Enregistrement.LIB_SEMAINE_TYPE = Me.txt_Libelle.Text
        Me.ClasseGestion.Enregistrement.COULEUR = CLng(Me.txt_Couleur.BoxRoBackColor.ToArgb)
    End Sub
#End Region

#Region "Gestion de la semaine courante"

    ''' <summary>
    ''' Resets all seven days to the non-working look: placeholder text, both checkboxes cleared,
    ''' the three time-range boxes hidden and the day buttons hidden. The guard flag is set only if
    ''' it was clear, and cleared only by the call that set it. A caller that already holds the flag
    ''' therefore still holds it after this returns.
    ''' </summary>
    Private Sub f_Efface_Semaine_Courante()
        Dim bTempo As Boolean = False

        '--- Gestion évènementielle 
        If (Me._blnCheckEnCours = False) Then
            Me._blnCheckEnCours = True
            bTempo = True
        End If

        Dim groupJour As CalreVo.Controls.VSCheckBox, groupHoraire As CalreVo.Controls.VSCheckBox
        Dim txtBox As CalreVo.Controls.VSTextBox

        ' Days run 1 to 7 as in the record, while control names use 0 to 6, hence i - 1 in every
        ' lookup.
        For i As Integer = 1 To 7
            txtBox = CType(Me.Controls.Item("txt_JourType" & CStr(i - 1)), VSTextBox)
            txtBox.BoxText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1525", "Jour non travaillé", New String() {})

            txtBox.BoxRoBackColor = System.Drawing.SystemColors.Control
            groupJour = CType(Me.Controls.Item("chk_JourType" & CStr(i - 1)), VSCheckBox)
            groupHoraire = CType(Me.Controls.Item("chk_HoraireX" & CStr(i - 1)), VSCheckBox)

            ' Setting Checked fires CheckedChanged; the guard held above makes those handlers exit
            ' without opening a picker.
            groupJour.Checked = False
            groupHoraire.Checked = False

            '--- Les 3 plages 
            For j As Integer = 1 To 3
                '--- Aff
                txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(j - 1)), VSTextBox)
                ' Placeholder text only; the box stays hidden until f_Charger_Semaine_Courante
                ' fills and shows it.
                txtBox.BoxText = "00:00-00:00"
                txtBox.Visible = False
                txtBox.BoxRoBackColor = System.Drawing.SystemColors.Control
            Next

            ' With False, both helpers hide the day's buttons and grey its label box without
            ' touching the checkboxes, which were cleared just above.
            Me.f_Active_Jour_Horaire(i, False)
            Me.f_Active_Jour_Type(i, False)
        Next i

        '--- Fin évènementielle 
        If bTempo = True Then
            Me._blnCheckEnCours = False
        End If

    End Sub


    ''' <summary>
    ''' Paints a day's color swatch. Only a day defined with a standard day type gets that day
    ''' type's COULEUR, loaded read-only. A specific schedule, an undefined day or a failed load all
    ''' pass -1, which Color.FromArgb turns into opaque white.
    ''' </summary>
    Private Sub f_Charger_Couleur_Jour(ByVal p_intJour As Integer)
        Dim blnJourNormal As Boolean
        Dim strCodeJour As String = String.Empty
        Dim AGJ As New claAppGestionJour(Me._oBag, Me._oPlanning)
        AGJ.Lecture_Seule = True

        ' Without a loaded record there is nothing to look up, and the swatch keeps its current
        ' color.
        If (Me.ClasseGestion Is Nothing) Then Exit Sub
        If (Me.ClasseGestion.EstCharger = False) Then Exit Sub

        If (Me.ClasseGestion.Est_Jour_Definit(p_intJour, strCodeJour, blnJourNormal) = True) Then
            '--- Jour normal
            If (blnJourNormal = True) Then
                If (AGJ.Charger(strCodeJour) = True) Then
                    f_Placer_Couleur_Jour(p_intJour, AGJ.Enregistrement.COULEUR)
                Else
                    f_Placer_Couleur_Jour(p_intJour, -1)
                End If
            Else
                f_Placer_Couleur_Jour(p_intJour, -1)
            End If

        Else
            f_Placer_Couleur_Jour(p_intJour, -1)
        End If
    End Sub
    ''' <summary>
    ''' Swatch controls are named pic_Coul_J1 to pic_Coul_J7, so, unlike the other day controls, the
    ''' 1-based day number is used as is. The integer is read as a packed ARGB value.
    ''' </summary>
    Private Sub f_Placer_Couleur_Jour(ByVal p_intJour As Integer, ByVal p_Couleur As Integer)
        CType(Me.Controls.Item("pic_Coul_J" & CStr(p_intJour)), PictureBox).BackColor = System.Drawing.Color.FromArgb(p_Couleur)
    End Sub

    ''' <summary>
    ''' Rebuilds the display of all seven days from the loaded record; each change made through
    ''' f_Change_Code_Jour_Type ends here. Each day gets one of four looks: standard day type,
    ''' specific schedule, code with both flags off, or no code at all. Then its swatch and tooltip
    ''' are painted. Nothing happens without a loaded record, and the guard flag is handled as in
    ''' f_Efface_Semaine_Courante.
    ''' </summary>
    Private Sub f_Charger_Semaine_Courante()
        Dim blnTempo As Boolean
        Dim txtBox As VSTextBox, groupJour As VSCheckBox, groupHoraire As VSCheckBox
        Dim AGJour As New claAppGestionJour(Me._oBag, Me._oPlanning)
        Dim drSem As dsCalendrier.SEMAINE_TYPERow = Nothing, drJour As dsCalendrier.JOUR_TYPERow = Nothing
        Dim strTexteToolTip As String = String.Empty, strCodeJourTmp As String
        Dim nbPlages As Integer

        blnTempo = False

        AGJour.Lecture_Seule = True
        strCodeJourTmp = String.Empty

        '---- Vérification récursive
        If (Me._blnCheckEnCours = False) Then
            Me._blnCheckEnCours = True
            blnTempo = True
        End If

        If (Me.ClasseGestion.EstCharger AndAlso Me.ClasseGestion.Enregistrement IsNot Nothing) Then

            drSem = Me.ClasseGestion.Enregistrement

            For i As Integer = 1 To 7

                ' Reset for each day so the tooltip at the end of the loop describes this day and
                ' not the previous one.
                drJour = Nothing

                groupJour = CType(Me.Controls.Item("chk_JourType" & CStr(i - 1)), VSCheckBox)
                groupHoraire = CType(Me.Controls.Item("chk_HoraireX" & CStr(i - 1)), VSCheckBox)

                '-- Gestion acces
                groupJour.Enabled = (Me._ModeSaisie <> eModeSaisie.Consultation)
                groupHoraire.Enabled = (Me._ModeSaisie <> eModeSaisie.Consultation)

                ' A non-empty J{i}_COD_JOUR_TYPE means the day has a code, and the two FLAG
                ' columns then say which kind it is. Setting Checked here does not run the
                ' handlers because the guard is held.
                If (drSem("J" & CStr(i) & "_COD_JOUR_TYPE").Length > 0) Then
                    groupJour.Checked = CBool(drSem("FLAG_J" & CStr(i) & "_JOUR_TYPE_ACTIF"))
                    groupHoraire.Checked = CBool(drSem("FLAG_J" & CStr(i) & "_HORAIRE_EXCEPTIONNEL_ACTIF"))


                    '--- Si jour type 
                    If (groupJour.Checked = True) Then

                        txtBox = CType(Me.Controls.Item("txt_JourType" & CStr(i - 1)), VSTextBox)
                        txtBox.RbtnEnabled = (Me._ModeSaisie <> eModeSaisie.Consultation)
                        txtBox.RbtnVisible = True        ' Bouton enlever type
                        txtBox.LbtnVisible = True        ' Bouton info plage 

                        ' The label comes from the parent JOUR_TYPE row reached through relation
                        ' JOUR_TYPE_SEMAINE_TYPE_J{i}. If no parent row exists, the box keeps its
                        ' previous text and no ranges are loaded.
                        If (drSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & CStr(i)).Length > 0) Then
                            '' libelle du jour 
                            drJour = CType(drSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & CStr(i))(0), dsCalendrier.JOUR_TYPERow)
                            txtBox.BoxText = drJour.LIB_JOUR_TYPE
                            strCodeJourTmp = drJour.LIB_JOUR_TYPE
                            txtBox.BoxRoBackColor = System.Drawing.Color.LemonChiffon
                            txtBox.BoxRoForeColor = System.Drawing.Color.Black

                            '--- Charger les plages du jour 
                            AGJour.Charger(drJour.COD_JOUR_TYPE)
                            '--- Instant
                            If (AGJour.GetPlageHoraire(eFaction.instant) <> String.Empty) Then
                                ' An instant range takes the first slot alone, and the other two
                                ' slots are hidden.
                                txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(0)), VSTextBox)
                                txtBox.BoxText = AGJour.GetPlageHoraire(eFaction.instant)
                                txtBox.Visible = False
                                txtBox.BoxRoBackColor = System.Drawing.Color.LemonChiffon
                                txtBox.BoxRoForeColor = System.Drawing.Color.Black
                                If txtBox.Text.Trim.Length > 0 Then
                                    txtBox.Visible = True
                                Else
                                    txtBox.Visible = False
                                End If
                                CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(1)), VSTextBox).Visible = False
                                CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(2)), VSTextBox).Visible = False
                            Else
                                ' Otherwise the morning, afternoon and evening ranges are packed
                                ' into the first free slots, with nbPlages as the next slot to
                                ' fill. Example: morning 08:00-12:00, no afternoon, evening
                                ' 18:00-20:00. Morning fills slot 0 (nbPlages 1); the empty
                                ' afternoon blanks and hides slot 1; evening then overwrites and
                                ' shows slot 1 (nbPlages 2); the loop below hides slot 2.
                                nbPlages = 0
                                Dim strPlageHoraireTmp As String = String.Empty
                                For idxPlage As Integer = 0 To 2
                                    Select Case idxPlage
                                        Case 0
                                            strPlageHoraireTmp = AGJour.GetPlageHoraire(eFaction.matin)
                                        Case 1
                                            strPlageHoraireTmp = AGJour.GetPlageHoraire(eFaction.apresMidi)
                                        Case 2
                                            strPlageHoraireTmp = AGJour.GetPlageHoraire(eFaction.soir)
                                    End Select

                                    txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(nbPlages)), VSTextBox)
                                    If (strPlageHoraireTmp <> String.Empty) Then

                                        txtBox.BoxText = strPlageHoraireTmp
                                        txtBox.BoxRoBackColor = System.Drawing.Color.LemonChiffon
                                        txtBox.BoxRoForeColor = System.Drawing.Color.Black
                                        nbPlages = nbPlages + 1
                                    Else
                                        txtBox.BoxText = String.Empty
                                    End If

                                    If txtBox.BoxText.Trim.Length > 0 Then
                                        txtBox.Visible = True
                                    Else
                                        txtBox.Visible = False
                                    End If
                                Next
                                ' Hides each slot from nbPlages to 2 that the packing left unused;
                                ' with no range at all, nbPlages stays 0 and all three slots are
                                ' hidden.
                                For idxVide As Integer = nbPlages To 2
                                    CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(idxVide)), VSTextBox).Visible = False
                                Next
                            End If

                            ' Releases the loaded day type so the same AGJour can load the next
                            ' day's type on a later pass.
                            AGJour.Decharger()
                        End If

                        '---- Propose un horaire spécifique 
                        Me.Controls.Item("btn_HoraireX" & CStr(i - 1)).Visible = False

                        '--- Sinon Si horaire spec 
                    ElseIf groupHoraire.Checked = True Then
                        ' Specific-schedule look: the remove and detail buttons are hidden because
                        ' they act on standard day types, and the edit button is offered instead.
                        txtBox = CType(Me.Controls.Item("txt_JourType" & CStr(i - 1)), VSTextBox)
                        txtBox.RbtnVisible = False        ' Bouton enlève type
                        txtBox.LbtnVisible = False        ' Bouton info plage
                        txtBox.BoxRoBackColor = System.Drawing.Color.White
                        txtBox.BoxRoForeColor = System.Drawing.Color.DarkGray

                        '----- Charger les plages de l'horaire spéc
                        If (drSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & CStr(i)).Length > 0) Then
                            '' libelle du jour 
                            drJour = CType(drSem.GetParentRows("JOUR_TYPE_SEMAINE_TYPE_J" & CStr(i))(0), dsCalendrier.JOUR_TYPERow)
                            txtBox.BoxText = drJour.LIB_JOUR_TYPE
                            strCodeJourTmp = drJour.LIB_JOUR_TYPE

                            '---- Couleur de fond 
                            txtBox.BoxRoBackColor = System.Drawing.Color.FromArgb(255, 230, 230)
                            txtBox.BoxRoForeColor = System.Drawing.Color.Black

                            '--- Charger les plages du jour 
                            AGJour.Charger(drJour.COD_JOUR_TYPE)

                            '--- Instant
                            If (AGJour.GetPlageHoraire(eFaction.instant) <> String.Empty) Then
                                txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(0)), VSTextBox)
                                txtBox.BoxText = AGJour.GetPlageHoraire(eFaction.instant)
                                txtBox.BoxRoBackColor = System.Drawing.Color.FromArgb(255, 230, 230)
                                txtBox.BoxRoForeColor = System.Drawing.Color.Black

                                If txtBox.BoxText.Trim.Length > 0 Then
                                    txtBox.Visible = True
                                Else
                                    txtBox.Visible = False
                                End If

                                CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(1)), VSTextBox).Visible = False
                                CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(2)), VSTextBox).Visible = False
                            Else
                                ' Same packing as for a standard day type, but here each empty
                                ' period hides the slot at nbPlages, the one the next range would
                                ' use. Example: no morning hides slot 0, an afternoon range then
                                ' fills and shows slot 0, and no evening hides slot 1.
                                nbPlages = 0
                                Dim strPlageHoraireTmp As String = String.Empty
                                For idxPlage As Integer = 0 To 2
                                    Select Case idxPlage
                                        Case 0
                                            strPlageHoraireTmp = AGJour.GetPlageHoraire(eFaction.matin)
                                        Case 1
                                            strPlageHoraireTmp = AGJour.GetPlageHoraire(eFaction.apresMidi)
                                        Case 2
                                            strPlageHoraireTmp = AGJour.GetPlageHoraire(eFaction.soir)
                                    End Select

                                    txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(nbPlages)), VSTextBox)
                                    If Not (strPlageHoraireTmp = String.Empty) Then
                                        txtBox.BoxText = strPlageHoraireTmp
                                        txtBox.BoxRoBackColor = System.Drawing.Color.FromArgb(255, 230, 230)
                                        txtBox.BoxRoForeColor = System.Drawing.Color.Black
                                        nbPlages = nbPlages + 1
                                        txtBox.Visible = True
                                    Else
                                        txtBox.Visible = False
                                    End If
                                Next
                            End If

                            AGJour.Decharger()
                        End If

                        '---- Propose un horaire spécifique 
                        Me.Controls.Item("btn_HoraireX" & CStr(i - 1)).Visible = Me._ModeSaisie <> eModeSaisie.Consultation

                    Else

                        ' A code exists but neither flag is set, so the day is shown as
                        ' non-working with its ranges hidden and no edit button.
                        txtBox = CType(Me.Controls.Item("txt_JourType" & CStr(i - 1)), VSTextBox)
                        txtBox.RbtnEnabled = False
                        txtBox.BoxText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1525", "Jour non travaillé", New String() {})
                        strTexteToolTip = txtBox.BoxText
                        txtBox.BoxRoBackColor = System.Drawing.SystemColors.Control

                        For idxPlage As Integer = 1 To 3
                            txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(idxPlage - 1)), VSTextBox)
                            txtBox.Visible = False
                        Next
                        txtBox.BoxRoBackColor = Color.White
                        txtBox.BoxRoForeColor = Color.DarkGray

                        '---- Pas de type de jour
                        Me.Controls.Item("btn_HoraireX" & CStr(i - 1)).Visible = False
                    End If

                Else
                    ' No code for this day: it is shown as non-working, every range box is hidden
                    ' and the edit button is hidden.
                    txtBox = CType(Me.Controls.Item("txt_JourType" & CStr(i - 1)), VSTextBox)
                    txtBox.RbtnEnabled = False
                    txtBox.BoxText = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1525", "Jour non travaillé", New String() {})

                    txtBox.BoxRoBackColor = Color.White
                    txtBox.BoxRoForeColor = Color.DarkGray

                    For idxPlage As Integer = 1 To 3
                        txtBox = CType(Me.Controls.Item("txt_Plage" & CStr(i - 1) & "_" & CStr(idxPlage - 1)), VSTextBox)
                        txtBox.Visible = False
                    Next

                    '---- Pas de type de jour
                    Me.Controls.Item("btn_HoraireX" & CStr(i - 1)).Visible = False
                End If

                '--- Couleur 
                f_Charger_Couleur_Jour(i)

                '---- Toolltip couleur 
                If Not drJour Is Nothing Then
                    ' Tooltip text is the day type label when a parent row was found during this
                    ' pass, otherwise the non-working-day text.
                    strTexteToolTip = drJour.LIB_JOUR_TYPE
                Else
                    strTexteToolTip = Me._oBag.Local.GetText(My.Resources.ID_RES, "_#1525", "Jour non travaillé", New String() {})
                End If

                ' Each swatch gets the localised weekday name, the text above and a hint that
                ' clicking copies its color to the week; for i = 1 that is pic_Coul_J1 with the
                ' Monday text.
                Select Case i
                    Case 1
                        Me._toolTip.SetToolTip(Me.pic_Coul_J1, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0635", "Lundi", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                    Case 2
                        Me._toolTip.SetToolTip(Me.pic_Coul_J2, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0636", "Mardi", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                    Case 3
                        Me._toolTip.SetToolTip(Me.pic_Coul_J3, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0637", "Mercredi", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                    Case 4
                        Me._toolTip.SetToolTip(Me.pic_Coul_J4, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0638", "Jeudi", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                    Case 5
                        Me._toolTip.SetToolTip(Me.pic_Coul_J5, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0639", "Vendredi", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                    Case 6
                        Me._toolTip.SetToolTip(Me.pic_Coul_J6, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0640", "Samedi", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                    Case 7
                        Me._toolTip.SetToolTip(Me.pic_Coul_J7, Me._oBag.Local.GetText(My.Resources.ID_RES, "_#0641", "Dimanche", New String() {}) & " : " & strTexteToolTip & System.Environment.NewLine & Me._oBag.Local.GetText(My.Resources.ID_RES, "_#3248", "Cliquez pour appliquer cette couleur à la semaine type", New String() {}))
                End Select

            Next i
        End If
        ' Clears the guard only if this call set it, so a handler that called in while holding it
        ' still holds it afterwards.
        If (blnTempo = True) Then Me._blnCheckEnCours = False
    End Sub


    ''' <summary>
    ''' Shows or greys a day's standard day-type box. When activating, it also checks the day-type
    ''' box and unchecks the specific-schedule box, keeping the two mutually exclusive. When
    ''' deactivating it leaves both checkboxes alone, so the caller sets them. Callers hold the
    ''' guard flag, so these Checked changes do not run the handlers.
    ''' </summary>
    Private Sub f_Active_Jour_Type(ByVal p_intJour As Integer, ByVal p_blnActif As Boolean)
        Dim groupJour As VSCheckBox, groupHoraire As VSCheckBox
        Dim txtBox As VSTextBox = CType(Me.Controls.Item("txt_JourType" & CStr(p_intJour - 1)), VSTextBox)
        groupJour = CType(Me.Controls.Item("chk_JourType" & CStr(p_intJour - 1)), VSCheckBox)
        groupHoraire = CType(Me.Controls.Item("chk_HoraireX" & CStr(p_intJour - 1)), VSCheckBox)

        '---- Affiche le bouton enlever type 
        txtBox.RbtnVisible = p_blnActif

        '---- Affiche le bouton détail des plages horaires
        txtBox.LbtnVisible = p_blnActif

        '---- On valide les 2 cases à cocher 
        If p_blnActif Then

            groupJour.Checked = p_blnActif

            '--- mutuelle exclusion 
            groupHoraire.Checked = Not p_blnActif
        End If

        If p_blnActif Then
            txtBox.BoxRoBackColor = System.Drawing.Color.LemonChiffon
            txtBox.BoxRoForeColor = System.Drawing.Color.Black
        Else
            txtBox.BoxRoBackColor = System.Drawing.Color.White
            txtBox.BoxRoForeColor = System.Drawing.Color.DarkGray
        End If
    End Sub

    ''' <summary>
    ''' Counterpart for the specific schedule: shows or hides the day's edit button and, when
    ''' activating, unchecks the day-type box and checks the specific-schedule box. Deactivating
    ''' only hides the button.
    ''' </summary>
    Private Sub f_Active_Jour_Horaire(ByVal p_intJour As Integer, ByVal p_blnActif As Boolean)
        Dim groupJour As VSCheckBox, groupHoraire As VSCheckBox
        Dim libBox As Label = CType(Me.Controls.Item("lbl_JourType" & CStr(p_intJour - 1)), Label)
        groupJour = CType(Me.Controls.Item("chk_JourType" & CStr(p_intJour - 1)), VSCheckBox)
        groupHoraire = CType(Me.Controls.Item("chk_HoraireX" & CStr(p_intJour - 1)), VSCheckBox)

        '---- Affiche le bouton horaire exceptionnel
        Me.Controls.Item("btn_HoraireX" & CStr(p_intJour - 1)).Visible = p_blnActif

        '--- On valide les 2 cases à cocher 
        If p_blnActif Then
            '--- mutuelle exclusion 
            groupJour.Checked = Not p_blnActif
            groupHoraire.Checked = p_blnActif
        End If
    End Sub

    ''' <summary>
    ''' Opens the day-type detail form for a week-specific schedule tied to the current week code
    ''' and day (OptionAjout). It opens in Creation when p_blnNouveau is True, otherwise in
    ''' Modification of p_strCode. Returns the saved day type's code after OK, or an empty string
    ''' after any other result, which callers treat as cancelled.
    ''' </summary>
    Private Function f_Affiche_Picker_Horaire_Type(ByVal p_strCode As String, ByVal p_blnNouveau As Boolean, ByVal p_intJour As Integer, ByVal p_blnAfficheAGauche As Boolean) As String
        '---- Lancement de l'écran de saisie 
        Dim f As New frmDetailJourTypeV2(Me._oBag, Me._oPlanning, Nothing)
        f.Categorie = eJourType.Specifique
        f.CodeSemaine = Me.ClasseGestion.Enregistrement.COD_SEMAINE_TYPE
        f.OptionAjout = p_intJour
        '---- Configuration
        If (p_blnNouveau = True) Then
            f.Formulaire_Configurer(eModeSaisie.Creation, p_strCode)
        Else
            f.Formulaire_Configurer(eModeSaisie.Modification, p_strCode)
        End If

        ' Places the dialog beside the pointer. On the left its right edge sits 30 pixels left of
        ' the pointer (X - 30 - Width); on the right its left edge sits 15 pixels right. Top
        ' centres it vertically: pointer Y 500 and height 300 give Top 350.
        f.StartPosition = FormStartPosition.Manual

        If (p_blnAfficheAGauche = True) Then
            f.Left = Control.MousePosition.X - 30 - f.Width
        Else
            f.Left = Control.MousePosition.X + 15
        End If


        f.Top = CType((Control.MousePosition.Y - f.Height / 2), Integer)

        ' Affichage ecran picker
        If (f.ShowDialog(Me) = DialogResult.OK) Then
            p_strCode = f.ClasseGestion.Enregistrement.COD_JOUR_TYPE
        Else
            p_strCode = String.Empty
        End If

        '--- Decharger 
        f.ClasseGestion.Decharger()
        f.Dispose()
        f = Nothing

        Return p_strCode
    End Function

    ''' <summary>
    ''' Opens the day-type list in selection mode, without holidays, with p_strCode preselected and
    ''' placed beside the pointer as in f_Affiche_Picker_Horaire_Type. Returns the selected code
    ''' after OK. On cancel it returns p_strCode unchanged, so a caller passing an empty string gets
    ''' empty back, and one passing the current code gets that code.
    ''' </summary>
    Private Function f_Affiche_Picker_Jour_Type(ByVal p_strCode As String, ByVal p_blnPositionAGauche As Boolean) As String

        '---- Lancement de l'écran de saisie 
        Dim f As New frmListeJoursTypeV2(Me._oBag, Me._oPlanning)
        f.Affiche_Ferie = False
        f.Mode_Selection = True
        ' The list is initialised before it is configured, and the preselected code is set only
        ' after configuration.
        f.Formulaire_Initialiser()
        f.Formulaire_Configurer(eModeSaisie.Consultation)

        '---- Mode selection 
        f.Code_Jour_Selectionner = p_strCode

        '--- Positionner le dialogue 
        f.StartPosition = FormStartPosition.Manual
        f.Top = CType(Control.MousePosition.Y - f.Height / 2, Integer)

        If (p_blnPositionAGauche = True) Then
            f.Left = Control.MousePosition.X - 30 - f.Width
        Else
            f.Left = Control.MousePosition.X + 15
        End If

        ' Affichage ecran picker
        If (f.ShowDialog(Me) = DialogResult.OK) Then p_strCode = f.Code_Jour_Selectionner

        f.Dispose()
        f = Nothing
        Return p_strCode

    End Function

    ''' <summary>
    ''' Stores a code for a day through Definit_Jour, with p_blnJour True for a standard day type
    ''' and False for a specific schedule; an empty code clears the day. The whole week is then
    ''' redrawn so labels, ranges, buttons and swatch match the record.
    ''' </summary>
    Private Sub f_Change_Code_Jour_Type(ByVal p_intJour As Integer, ByVal p_strCodeJour As String, ByVal p_blnJour As Boolean)
        Dim strCodeBase As String = String.Empty
        Dim rowSemaineType As dsCalendrier.SEMAINE_TYPERow = Nothing
        '----- Si Jour 
        ''' enregistrement antérieur 
        If Me.ClasseGestion.EstCharger AndAlso (Not Me.ClasseGestion.Enregistrement Is Nothing) Then
            If Me.ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE").Length > 0 Then
                strCodeBase = CStr(Me.ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE"))
            End If

        End If

        '--- Modif 
        Me.ClasseGestion.Definit_Jour(p_intJour, p_blnJour, p_strCodeJour)

        f_Charger_Semaine_Courante()
    End Sub

    ''' <summary>
    ''' Returns the J{n}_COD_JOUR_TYPE value of day n (1 to 7), or an empty string when no record is
    ''' loaded or the day has no code; callers read empty as no day type.
    ''' </summary>
    Private Function Recherche_Code_Jour_Type(ByVal p_intJour As Integer) As String
        Dim strCodeBase As String = String.Empty
        Dim rowSemaineType As dsCalendrier.SEMAINE_TYPERow = Nothing

        '----- Si Jour 
        ''' enregistrement antérieur 
        If Me.ClasseGestion.EstCharger AndAlso (Not Me.ClasseGestion.Enregistrement Is Nothing) Then
            If Me.ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE").Length > 0 Then
                strCodeBase = CStr(Me.ClasseGestion.Enregistrement("J" & CStr(p_intJour) & "_COD_JOUR_TYPE"))
            End If

        End If

        Return strCodeBase
    End Function

#End Region

#Region "Traitements divers"

    ''' <summary>
    ''' Opens the color picker centred on screen with the application palette and the current week
    ''' color preselected. On OK only the color box changes. The record receives the color at
    ''' validation, and f_Controle_Modification reports the difference meanwhile.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker()
        Dim sFrm As CalreVo.Kernel.frmColorPicker

        sFrm = New CalreVo.Kernel.frmColorPicker()
        sFrm.StartPosition = FormStartPosition.CenterScreen
        sFrm.ShowInTaskbar = False

        Dim coul As Color = Me.txt_Couleur.BoxRoBackColor

        sFrm.Formulaire_Configurer(Me._oPalette, coul)

        If sFrm.ShowDialog(Me) = DialogResult.OK Then
            Me.txt_Couleur.BoxRoBackColor = sFrm.CouleurChoisie
        End If

        sFrm.Dispose()
        sFrm = Nothing
    End Sub

    ''' <summary>
    ''' Shows a day type read-only in its detail form, modal over this form.
    ''' </summary>
    Private Sub Action_Affiche_Detail_Jour_Type(ByVal p_strCodeJour As String)
        Dim sFrm As frmDetailJourTypeV2

        sFrm = New frmDetailJourTypeV2(Me._oBag, Me._oPlanning, Nothing)
        sFrm.Formulaire_Configurer(eModeSaisie.Consultation, p_strCodeJour)

        sFrm.ShowDialog(Me)
        sFrm.Dispose()
        sFrm = Nothing
    End Sub

#End Region

#Region "Evènementiel"

    ''' <summary>
    ''' Clicking any of the seven swatches copies its color into the week color box. An undefined or
    ''' specific day gives white, since its swatch was painted from -1.
    ''' </summary>
    Private Sub pic_Coul_J1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Coul_J1.Click, pic_Coul_J2.Click, pic_Coul_J3.Click, pic_Coul_J4.Click, pic_Coul_J5.Click, pic_Coul_J6.Click, pic_Coul_J7.Click
        Me.txt_Couleur.BoxRoBackColor = CType(sender, PictureBox).BackColor
    End Sub


    ''' <summary>
    ''' Handles the standard day-type checkbox; its Tag holds the 1-based day number. Checking opens
    ''' the day-type picker with nothing preselected, and cancelling unchecks the box again. A
    ''' chosen code replaces any existing definition, which is cleared first; the day is then set as
    ''' a standard type and activated, which unchecks the specific-schedule box. Unchecking clears
    ''' the day. The guard is held throughout, so the Checked changes made here do not re-enter.
    ''' </summary>
    Private Sub chk_JourType_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_JourType0.CheckedChanged, chk_JourType1.CheckedChanged, chk_JourType2.CheckedChanged, chk_JourType3.CheckedChanged, chk_JourType4.CheckedChanged, chk_JourType5.CheckedChanged, chk_JourType6.CheckedChanged
        Dim strCodeTempo As String = String.Empty, blnFlagJour As Boolean = False
        Dim strCodeChoisi As String
        Dim AGJour As New claAppGestionJour(Me._oBag, Me._oPlanning)

        '--- Vérif évènementielle 
        If (Me._blnCheckEnCours = True) Then Exit Sub

        '--- Stop evènementiel 
        Me._blnCheckEnCours = True

        '--- Recup données 
        Dim groupCheck = CType(sender, VSCheckBox), intIndex As Integer = CInt(groupCheck.Tag)

        '--- CheckBox 
        If groupCheck.Checked = True Then

            ' Reads the day's current code and kind before the picker opens; both are used below
            ' to clear the old definition.
            Me.ClasseGestion.Est_Jour_Definit(intIndex, strCodeTempo, blnFlagJour)

            ' Couche de picker avec pos à droite 
            strCodeChoisi = Me.f_Affiche_Picker_Jour_Type(String.Empty, False)

            If strCodeChoisi.Trim.Length = 0 Then
                '--- Annule
                groupCheck.Checked = False
                Me.f_Active_Jour_Type(intIndex, False)

            Else
                ' Clearing with the old kind (blnFlagJour) removes the previous definition,
                ' whichever kind it was, before the new standard code is stored.
                If (strCodeTempo.Trim.Length > 0) Then
                    '---- Net des données semaine 
                    Me.ClasseGestion.Definit_Jour(intIndex, blnFlagJour, "")
                End If

                Me.f_Change_Code_Jour_Type(intIndex, strCodeChoisi, True)
                Me.f_Active_Jour_Type(intIndex, True)

                groupCheck.Checked = True
            End If
        Else
            '---- On efface 
            Me.f_Change_Code_Jour_Type(intIndex, String.Empty, True)
            Me.f_Active_Jour_Type(intIndex, False)
            groupCheck.Checked = False
        End If

        '--- Fin evènementiel 
        Me._blnCheckEnCours = False
    End Sub

    ''' <summary>
    ''' Handles the specific-schedule checkbox, with Tag as the 1-based day. Checking opens the
    ''' specific-schedule editor in creation mode with the day's current code. An empty result means
    ''' cancel: the box is unchecked and the button hidden. Otherwise the specific box is activated,
    ''' which unchecks the day-type box, and the new code is stored with p_blnJour False. Unchecking
    ''' hides the button and clears the day.
    ''' </summary>
    Private Sub chk_Horaire_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_HoraireX0.CheckedChanged, chk_HoraireX1.CheckedChanged, chk_HoraireX2.CheckedChanged, chk_HoraireX3.CheckedChanged, chk_HoraireX4.CheckedChanged, chk_HoraireX5.CheckedChanged, chk_HoraireX6.CheckedChanged
        Dim strCodeTempo As String = String.Empty, blnFlagJour As Boolean

        '--- Vérif évènementielle 
        If (Me._blnCheckEnCours = True) Then Exit Sub

        '--- Stop evènementiel 
        Me._blnCheckEnCours = True

        '--- Recup données 
        Dim groupCheck = CType(sender, VSCheckBox), intIndex As Integer = CInt(groupCheck.Tag)

        '--- CheckBox 
        If groupCheck.Checked = True Then

            Me.ClasseGestion.Est_Jour_Definit(intIndex, strCodeTempo, blnFlagJour)

            strCodeTempo = Me.f_Affiche_Picker_Horaire_Type(strCodeTempo, True, intIndex, False)

            If strCodeTempo.Trim.Length = 0 Then
                '--- Annule
                groupCheck.Checked = False
                Me.f_Active_Jour_Horaire(intIndex, False)

                '--- Fin evènementielle 
                Me._blnCheckEnCours = False

                ' The early exit skips the release at the end of the method, so the guard is
                ' released just before it; left set, it would make both checkbox handlers exit on
                ' every later click.
                Exit Sub
            End If

            groupCheck.Checked = True

            Me.f_Active_Jour_Horaire(intIndex, True)

            Me.f_Change_Code_Jour_Type(intIndex, strCodeTempo, False)

        Else
            '---- On efface 
            groupCheck.Checked = False

            Me.f_Active_Jour_Horaire(intIndex, False)
            Me.f_Change_Code_Jour_Type(intIndex, String.Empty, False)
        End If

        '--- Fin evènementielle 
        Me._blnCheckEnCours = False
    End Sub

    ''' <summary>
    ''' Right button of a day's label box, shown for an active standard day type. It reopens the
    ''' day-type picker left of the pointer with the current code preselected and stores the result.
    ''' Cancelling returns the current code, which is stored again as it was.
    ''' </summary>
    Private Sub txt_JourType_RightButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_JourType1.RightButtonClick, txt_JourType0.RightButtonClick, txt_JourType2.RightButtonClick, txt_JourType3.RightButtonClick, txt_JourType4.RightButtonClick, txt_JourType5.RightButtonClick, txt_JourType6.RightButtonClick
        Dim strCode As String = String.Empty, intIdxJour As Integer
        Dim rowSemaineType As dsCalendrier.SEMAINE_TYPERow = Nothing

        intIdxJour = CInt(CType(sender, VSTextBox).Tag)
        strCode = Me.Recherche_Code_Jour_Type(intIdxJour)
        strCode = Me.f_Affiche_Picker_Jour_Type(strCode, True)

        Me.f_Change_Code_Jour_Type(intIdxJour, strCode, True)
    End Sub

    ''' <summary>
    ''' Same action as the label box's right button, for a Button whose Tag holds the 1-based day
    ''' number.
    ''' </summary>
    Private Sub btn_Action0_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim oBouton As Button = CType(sender, Button), intJour As Integer
        Dim strCodeJour As String = String.Empty
        Dim rowSemaineType As dsCalendrier.SEMAINE_TYPERow = Nothing

        intJour = CInt(oBouton.Tag)
        strCodeJour = Me.Recherche_Code_Jour_Type(intJour)

        strCodeJour = Me.f_Affiche_Picker_Jour_Type(strCodeJour, True)

        Me.f_Change_Code_Jour_Type(intJour, strCodeJour, True)
    End Sub

    ''' <summary>
    ''' Edits the existing specific schedule of a day in Modification mode, with the dialog on the
    ''' left. Only a non-empty result is stored, so after a cancel the record and display stay as
    ''' they were.
    ''' </summary>
    Private Sub btn_HoraireX0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_HoraireX0.Click, btn_HoraireX1.Click, btn_HoraireX2.Click, btn_HoraireX3.Click, btn_HoraireX4.Click, btn_HoraireX5.Click, btn_HoraireX6.Click
        Dim intJour As Integer, strCodeHoraire As String = String.Empty

        intJour = CInt(CType(sender, Button).Tag)
        strCodeHoraire = Me.Recherche_Code_Jour_Type(intJour)

        strCodeHoraire = Me.f_Affiche_Picker_Horaire_Type(strCodeHoraire, False, intJour, True)
        If strCodeHoraire.Trim.Length > 0 Then
            '--- Mise à jour 
            Me.f_Change_Code_Jour_Type(intJour, strCodeHoraire, False)

            '---- Forcer le reaffichage 
            Me.f_Charger_Semaine_Courante()
        End If
    End Sub
    ''' <summary>
    ''' Opens the day-type list, read-only in Consultation and otherwise editable with
    ''' Cas_Emploi_Visible off. Day types edited there may be used by this week, so the week is
    ''' redrawn after the dialog closes to show new labels, ranges and colors.
    ''' </summary>
    Private Sub btn_JoursType_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_JoursType.Click

        Dim fListe As New frmListeJoursTypeV2(Me._oBag, Me._oPlanning)

        fListe.Formulaire_Initialiser()

        If Me._ModeSaisie = eModeSaisie.Consultation Then
            fListe.Formulaire_Configurer(eModeSaisie.Consultation)
        Else
            fListe.Cas_Emploi_Visible = False
            fListe.Formulaire_Configurer(eModeSaisie.Modification)
        End If

        fListe.ShowDialog(Me)

        Me.f_Charger_Semaine_Courante()
        fListe.Dispose()

    End Sub

    ''' <summary>
    ''' Marks the Space key as handled for the control it is attached to.
    ''' </summary>
    Private Sub chk_JourType0_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Space Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The right button of the color box opens the palette picker.
    ''' </summary>
    Private Sub txt_Couleur_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        Me.Action_Ouvrir_ColorPicker()
    End Sub

    ''' <summary>
    ''' The second button of the color box proposes a color. Days without a definition are ignored.
    ''' If any defined day is a specific schedule, or a standard day whose code differs from
    ''' "JT_NT", the next color from Get_Couleur_Suivante is used; otherwise the color is white.
    ''' Example: Monday "JT_NT" and Tuesday another code give the next color, while only "JT_NT"
    ''' days, or no defined day, give white.
    ''' </summary>
    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click
        '---- Vérif Semaine fille des jours fériés 
        Dim strCode As String = String.Empty, blnJourNormal As Boolean
        Dim blnFerieOnly As Boolean = True
        ' * Parcours des jours 
        For i As Integer = 1 To 7
            If Me.ClasseGestion.Est_Jour_Definit(i, strCode, blnJourNormal) = True Then
                '--- Vérif 
                If (blnJourNormal = True) Then
                    If strCode <> "JT_NT" Then
                        blnFerieOnly = False
                        Exit For
                    End If
                Else
                    '--- Jour spec 
                    blnFerieOnly = False
                    Exit For
                End If
            End If
        Next i

        If (blnFerieOnly = False) Then
            '--- Couleur suivante 
            Me.txt_Couleur.BoxRoBackColor = Me.ClasseGestion.Get_Couleur_Suivante()
        Else
            '--- Semaine fille des jours feriés => blanc 
            Me.txt_Couleur.BoxRoBackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' The left button of a day's label box shows that day type read-only. The Tag is parsed as the
    ''' 1-based day number, and nothing opens when the day has no code.
    ''' </summary>
    Private Sub txt_JourType_LeftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_JourType0.LeftButtonClick, txt_JourType1.LeftButtonClick, txt_JourType2.LeftButtonClick, txt_JourType3.LeftButtonClick, txt_JourType4.LeftButtonClick, txt_JourType5.LeftButtonClick, txt_JourType6.LeftButtonClick
        If (sender Is Nothing) Then Return

        Dim intJour As Integer, strCodeJour As String = String.Empty

        intJour = Integer.Parse(CStr(CType(sender, VSTextBox).Tag))

        '--- Si jour ? 
        strCodeJour = Me.Recherche_Code_Jour_Type(intJour)

        If strCodeJour.Trim.Length > 0 Then
            Me.Action_Affiche_Detail_Jour_Type(strCodeJour)
        End If

    End Sub


#End Region

End Class
' </Refonte 2010-01>
