' Provides the dialog that edits one marker's configuration record, held by a
' claAppgestionConfigMarqueur object that the caller supplies. The form has three marker types,
' chosen by the radio buttons: 1 is a single colour and hatch, 2 is multi-state with up to five
' named states, and 3 is multi-state with a per-state reception flag. After construction,
' Formulaire_Configurer either resets the inputs or loads them from the record, localises the text
' and applies the enable and visibility rules through the Action_Activer_* methods. Only then does
' it set _FormulaireCharge, which the event handlers check before reacting. Picked colours and
' hatch styles live in each PictureBox Tag, while BackColor is only the displayed swatch and turns
' to the form background when an option is off. Formulaire_Saisie_Enregistrer validates the
' inputs, writes them back into the record and raises the force-refresh flag whenever a stored
' visual value changes.
Imports Microsoft.VisualBasic
Imports CalreVo.Kernel
Imports CalreVo.Controls

Partial Public Class frmConfigMarqueur
    Inherits frmConfigRoot

    ''' <summary>
    ''' Palette that supplies the default state colour and the default alert colour; it is also
    ''' handed to the colour picker dialog.
    ''' </summary>
    Private _oPalette As New claPaletteDP
    ''' <summary>
    ''' Colour object used only by the Paint handler to obtain the hatch brush for a motif swatch.
    ''' </summary>
    Private _oCouleurBlanche As New CalreVo.Kernel.claCouleur(-1)
    ''' <summary>
    ''' Marker number, copied from the record when one is loaded. It is shown in the title, passed
    ''' to Ajouter when the record must be created, and stays 0 when Formulaire_Configurer receives
    ''' no record.
    ''' </summary>
    Private _NumMarqueur As Integer
    ''' <summary>
    ''' Arrays that let loops address the designer controls by slot. Array index i corresponds to
    ''' record index i + 1 in LABEL_ETAT, COULEUR_ETAT, MOTIF_ETAT and RECEPTION_ELEMENT_ETAT.
    ''' </summary>
    Private _tab_rad_TypeMarqueur(2) As RadioButton
    Private _tab_txt_Etat_Label(4) As VSTextBox
    Private _tab_chk_Etat_Active(4) As CheckBox
    Private _tab_pic_Etat_Couleur(4) As PictureBox
    Private _tab_pic_Etat_Motif(4) As PictureBox
    Private _tab_cbo_Etat_Reception(4) As ComboBox

    ''' <summary>
    ''' Set whenever saving or toggling changes something that affects how markers are displayed;
    ''' the caller reads it through Force_Actualisation.
    ''' </summary>
    Protected _blnForceActualisation As Boolean
    Public Property Force_Actualisation() As Boolean
        Get
            Return _blnForceActualisation
        End Get
        Set(ByVal value As Boolean)
            _blnForceActualisation = value
        End Set
    End Property

    ''' <summary>
    ''' Management object supplied by Formulaire_Configurer; it is Nothing until then, so
    ''' ClasseGestion must not be used earlier.
    ''' </summary>
    Private _oClasseGestion As claAppgestionConfigMarqueur
    Public ReadOnly Property ClasseGestion() As claAppgestionConfigMarqueur
        Get
            Return _oClasseGestion
        End Get
    End Property

#Region "Constructeurs"
    Public Sub New()
        ' Cet appel est requis par le concepteur Windows Form.
        Call Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' The order matters here. InitializeComponent creates the controls,
    ''' Formulaire_Grouper_Controles puts them into the slot arrays, and
    ''' Formulaire_Charger_Valeurs_Fixes loops over those arrays, so each step needs the one before
    ''' it.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)
        ' Cet appel est requis par le concepteur Windows Form.
        Call Me.InitializeComponent()
        'Pour controler
        Call Me.Formulaire_Grouper_Controles()
        Call Me.Formulaire_Charger_Valeurs_Fixes()
    End Sub

    ''' <summary>
    ''' Fills the slot arrays from the numbered designer controls. Every later loop over index 0 to
    ''' 4 depends on this having run.
    ''' </summary>
    Private Sub Formulaire_Grouper_Controles()
        _tab_rad_TypeMarqueur(0) = rad_TypeMarqueur_1
        _tab_rad_TypeMarqueur(1) = rad_TypeMarqueur_2
        _tab_rad_TypeMarqueur(2) = rad_TypeMarqueur_3

        _tab_txt_Etat_Label(0) = txt_Etat_Label_1
        _tab_txt_Etat_Label(1) = txt_Etat_Label_2
        _tab_txt_Etat_Label(2) = txt_Etat_Label_3
        _tab_txt_Etat_Label(3) = txt_Etat_Label_4
        _tab_txt_Etat_Label(4) = txt_Etat_Label_5

        _tab_chk_Etat_Active(0) = chk_Active_Etat_1
        _tab_chk_Etat_Active(1) = chk_Active_Etat_2
        _tab_chk_Etat_Active(2) = chk_Active_Etat_3
        _tab_chk_Etat_Active(3) = chk_Active_Etat_4
        _tab_chk_Etat_Active(4) = chk_Active_Etat_5

        _tab_pic_Etat_Couleur(0) = pic_Couleur_Etat_1
        _tab_pic_Etat_Couleur(1) = pic_Couleur_Etat_2
        _tab_pic_Etat_Couleur(2) = pic_Couleur_Etat_3
        _tab_pic_Etat_Couleur(3) = pic_Couleur_Etat_4
        _tab_pic_Etat_Couleur(4) = pic_Couleur_Etat_5

        _tab_pic_Etat_Motif(0) = pic_Motif_Etat_1
        _tab_pic_Etat_Motif(1) = pic_Motif_Etat_2
        _tab_pic_Etat_Motif(2) = pic_Motif_Etat_3
        _tab_pic_Etat_Motif(3) = pic_Motif_Etat_4
        _tab_pic_Etat_Motif(4) = pic_Motif_Etat_5

        _tab_cbo_Etat_Reception(0) = cbo_Etat_Reception_1
        _tab_cbo_Etat_Reception(1) = cbo_Etat_Reception_2
        _tab_cbo_Etat_Reception(2) = cbo_Etat_Reception_3
        _tab_cbo_Etat_Reception(3) = cbo_Etat_Reception_4
        _tab_cbo_Etat_Reception(4) = cbo_Etat_Reception_5
    End Sub
#End Region

#Region "Localisation"
    ''' <summary>
    ''' Runs after the record is loaded so that _NumMarqueur is known for the %1 substitution in the
    ''' title and the activation checkbox.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1548", "Configuration du marqueur %1", _NumMarqueur.ToString)
        chk_ActiveMarqueur.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1549", "Activer le marqueur %1 et le nommer", _NumMarqueur.ToString)
        txt_Label_Marqueur.MaxLength = 100

        grp_Visuel_Indicatif_Actif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1550", "Visuel du marqueur indicatif actif")
        grp_Visuel_MultiEtat_Actif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2674", "Visuel du marqueur multi-état actif")

        grp_TypeMarqueur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1551", "Type de marqueur")
        grp_Visuel_Inactif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1552", "Visuel du marqueur inactif")
        grp_Avance.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1546", "Options avancées")

        rad_TypeMarqueur_1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1553", "Indicatif")
        rad_TypeMarqueur_2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2675", "Multi-état")
        rad_TypeMarqueur_3.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2676", "Multi-état avec attente de réception d'un élément")

        chk_Alerte_Element_Non_Recu.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2677", "Générer une alerte si élément non reçu et date de réception prévue dépassée")
        lbl_Alerte_Couleur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1554", "Couleur de cette alerte") & " :"

        rad_Inactif_Couleur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1555", "Couleur marqueur inactif") & " :"
        rad_Inactif_Invisible.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1556", "Marqueur inactif invisible")

        lbl_Etat_Active.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2678", "Activer l'état et le nommer :")
        lbl_Etat_Couleur.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0677", "Couleur")
        lbl_Etat_Motif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1557", "Motif")
        lbl_Etat_Reception.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1675", "Réception de l'élément")

        btn_Portee.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2679", "Portée du marqueur...")
        btn_Complement.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2680", "Compléments multi-états...")
    End Sub
#End Region

#Region "Fonctions de chargement et mise en forme"
    ''' <summary>
    ''' Runs once per form instance, so the two combo items are added only once. The order of the
    ''' items defines the meaning of SelectedIndex everywhere else: 0 means waiting for reception
    ''' and 1 means element received.
    ''' </summary>
    Private Sub Formulaire_Charger_Valeurs_Fixes()
        Dim ind As Integer

        For ind = 0 To 4
            _tab_txt_Etat_Label(ind).BoxRoBackColor = Me.BackColor

            ' The slot number stored in Tag lets the shared SelectedIndexChanged handler know
            ' which combo fired.
            _tab_cbo_Etat_Reception(ind).Tag = ind
            _tab_cbo_Etat_Reception(ind).Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1683", "Attente de réception"))
            _tab_cbo_Etat_Reception(ind).Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1682", "Elément reçu"))
        Next ind

    End Sub
    ''' <summary>
    ''' Always returns True. When the management object has no record, the form switches to add mode
    ''' unless it is in delete mode, then resets the inputs. Otherwise it loads them from the
    ''' record. The Action_Activer_* calls then set enabled, visible and greyed states from the
    ''' loaded values. _FormulaireCharge is set last so that the CheckedChanged and
    ''' SelectedIndexChanged events raised while filling the controls are ignored.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByRef p_oClasse As claAppgestionConfigMarqueur) As Boolean

        Call MyBase.Formulaire_Configurer(p_Mode)

        _oClasseGestion = p_oClasse
        If ClasseGestion.Enregistrement Is Nothing Then
            If Me._ModeSaisie <> eModeSaisie.Suppression Then
                Me._ModeSaisie = eModeSaisie.Ajout
            End If
            Call Me.Formulaire_Saisie_Initialiser()
        Else
            _NumMarqueur = _oClasseGestion.Enregistrement.NUM_MARQUEUR
            Call Me.Formulaire_Saisie_Charger()
        End If
        Call Me.Formulaire_Localiser()
        Call Me.Action_Activer_Marqueur()

        Call Me.Action_Activer_TypeMarqueur()
        Call Me.Action_Activer_MultiEtat()
        Call Me.Action_Activer_Inactif()

        _FormulaireCharge = True
        txt_Label_Marqueur.Focus()

        Return True

    End Function
#End Region

#Region "Initialisation des données de traitement saisie"
    ''' <summary>
    ''' Defaults for a new marker: inactive, indicative type, no alert, inactive marker invisible,
    ''' and only the first state enabled. A motif Tag of -1 is the same value the save writes for an
    ''' unused motif.
    ''' </summary>
    Private Sub Formulaire_Saisie_Initialiser()

        'Activable
        chk_ActiveMarqueur.Checked = False

        'Caractéristique générale
        txt_Label_Marqueur.BoxText = ""
        rad_TypeMarqueur_1.Checked = True
        rad_TypeMarqueur_2.Checked = False
        rad_TypeMarqueur_3.Checked = False

        chk_Alerte_Element_Non_Recu.Checked = False
        pic_Couleur_Alerte.BackColor = _oPalette.CouleurAlerte.Color
        ' Tag keeps the real alert colour so it can be restored after the swatch has been greyed
        ' out.
        pic_Couleur_Alerte.Tag = pic_Couleur_Alerte.BackColor

        'Visuel
        rad_Inactif_Couleur.Checked = False
        rad_Inactif_Invisible.Checked = True
        pic_Couleur_Inactif.BackColor = Color.White
        pic_Couleur_Inactif.Tag = pic_Couleur_Inactif.BackColor

        pic_Couleur_Etat_Simple.BackColor = _oPalette.CouleurDefaut.Color
        ' Refresh raises the Paint handler, which redraws the hatch from the new Tag.
        pic_Motif_Etat_Simple.Tag = -1
        pic_Motif_Etat_Simple.Refresh()
        For ind As Integer = 0 To 4
            _tab_chk_Etat_Active(ind).Checked = (ind = 0)
            _tab_txt_Etat_Label(ind).Text = ""
            _tab_pic_Etat_Couleur(ind).BackColor = _oPalette.CouleurDefaut.Color
            _tab_cbo_Etat_Reception(ind).SelectedIndex = 0

            _tab_pic_Etat_Couleur(ind).Tag = _tab_pic_Etat_Couleur(ind).BackColor
            _tab_pic_Etat_Motif(ind).Tag = -1
            _tab_pic_Etat_Motif(ind).Refresh()
        Next

    End Sub
#End Region

#Region "Chargement données"
    ''' <summary>
    ''' Copies the record into the controls. For type 1 the five state slots get the same defaults
    ''' as a new marker. For the other types each slot takes its stored label, colour, motif and
    ''' reception value. A slot counts as enabled when it is the first one or has a non-empty label.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()
        Dim Ind As Integer
        Dim FlagAttenteReception As Boolean

        FlagAttenteReception = False

        'Activable
        chk_ActiveMarqueur.Checked = _oClasseGestion.EstActif()

        'Caractéristique générale
        txt_Label_Marqueur.BoxText = ClasseGestion.Enregistrement.LABEL_MARQUEUR

        ' Checks the radio whose position (1 to 3) equals TYPE_MARQUEUR and unchecks the others,
        ' so a value outside 1 to 3 leaves no type selected.
        For Ind = 1 To 3
            _tab_rad_TypeMarqueur(Ind - 1).Checked = (ClasseGestion.Enregistrement.TYPE_MARQUEUR = Ind)
        Next Ind
        ' The alert settings apply only to type 3; for other types the checkbox is cleared and the
        ' palette alert colour is kept as the value to show if the user later switches to type 3.
        If ClasseGestion.Enregistrement.TYPE_MARQUEUR = 3 Then
            chk_Alerte_Element_Non_Recu.Checked = ClasseGestion.Enregistrement.FLAG_ALERTE_ELEMENT_NON_RECU
            If chk_Alerte_Element_Non_Recu.Checked Then
                pic_Couleur_Alerte.BackColor = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR_ALERTE)
            Else
                pic_Couleur_Alerte.BackColor = _oPalette.CouleurAlerte.Color
            End If
        Else
            chk_Alerte_Element_Non_Recu.Checked = False
            pic_Couleur_Alerte.BackColor = _oPalette.CouleurAlerte.Color
        End If
        pic_Couleur_Alerte.Tag = pic_Couleur_Alerte.BackColor

        'Visuel
        rad_Inactif_Couleur.Checked = ClasseGestion.Enregistrement.FLAG_INACTIF_VISIBLE
        rad_Inactif_Invisible.Checked = Not ClasseGestion.Enregistrement.FLAG_INACTIF_VISIBLE
        ' Stored colours are ARGB integers; Color.FromArgb turns them back into the colour shown
        ' by the swatch.
        pic_Couleur_Inactif.BackColor = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR_INACTIF)
        pic_Couleur_Inactif.Tag = pic_Couleur_Inactif.BackColor

        ' A type 1 record keeps its colour and motif in the simple fields, and its state slots are
        ' not meaningful, so they are reset.
        If ClasseGestion.Enregistrement.TYPE_MARQUEUR = 1 Then
            pic_Couleur_Etat_Simple.BackColor = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR_SIMPLE)
            pic_Motif_Etat_Simple.Tag = ClasseGestion.Enregistrement.MOTIF_SIMPLE
            pic_Motif_Etat_Simple.Refresh()
            For Ind = 0 To 4
                _tab_chk_Etat_Active(Ind).Checked = (Ind = 0)
                _tab_txt_Etat_Label(Ind).Text = ""
                _tab_pic_Etat_Couleur(Ind).BackColor = _oPalette.CouleurDefaut.Color
                _tab_pic_Etat_Couleur(Ind).Tag = _tab_pic_Etat_Couleur(Ind).BackColor

                _tab_pic_Etat_Motif(Ind).Tag = -1
                _tab_pic_Etat_Motif(Ind).Refresh()

                _tab_cbo_Etat_Reception(Ind).SelectedIndex = 0
            Next
        Else
            ' A multi-state record keeps nothing in the simple fields, so the indicative swatch
            ' falls back to the palette default and an empty motif.
            pic_Couleur_Etat_Simple.BackColor = _oPalette.CouleurDefaut.Color
            pic_Motif_Etat_Simple.Tag = -1
            pic_Motif_Etat_Simple.Refresh()

            For Ind = 0 To 4
                _tab_txt_Etat_Label(Ind).BoxText = ClasseGestion.Enregistrement.LABEL_ETAT(Ind + 1)
                _tab_pic_Etat_Couleur(Ind).BackColor = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR_ETAT(Ind + 1))
                _tab_pic_Etat_Couleur(Ind).Tag = _tab_pic_Etat_Couleur(Ind).BackColor
                _tab_pic_Etat_Motif(Ind).Tag = ClasseGestion.Enregistrement.MOTIF_ETAT(Ind + 1)
                _tab_pic_Etat_Motif(Ind).Refresh()
                ' The first state is always enabled; any other state is enabled only if it has a
                ' stored label, because saving writes an empty label for disabled states.
                _tab_chk_Etat_Active(Ind).Checked = (Ind = 0 OrElse _tab_txt_Etat_Label(Ind).BoxText.Length > 0)
                If _tab_chk_Etat_Active(Ind).Checked Then
                    ' The stored reception value is used directly as the combo index, so it must
                    ' be 0 or 1 for an enabled state.
                    _tab_cbo_Etat_Reception(Ind).SelectedIndex = CType(ClasseGestion.Enregistrement.RECEPTION_ELEMENT_ETAT(Ind + 1), Short)
                    If _tab_cbo_Etat_Reception(Ind).SelectedIndex = 1 Then
                        FlagAttenteReception = True
                    End If
                Else
                    ' For a disabled state that follows an enabled "received" state, the combo is
                    ' shown as received as well. For example, with stored values 0, 0, 1 on states
                    ' 1 to 3, states 4 and 5 show "received", matching the cascade done by
                    ' Action_Changer_Etat_Reception.
                    If FlagAttenteReception Then
                        '-- Cas de validation incrementale pour arriver sur état "Recu"
                        _tab_cbo_Etat_Reception(Ind).SelectedIndex = 1
                    Else
                        _tab_cbo_Etat_Reception(Ind).SelectedIndex = 0
                    End If
                End If
            Next Ind
        End If
        '-- Avance
        '-- -- pas de chargement

    End Sub
#End Region

#Region "Validation et enregistrement des données de traitement saisie"
    ''' <summary>
    ''' Writes the controls into the record. It returns False without writing when record creation
    ''' fails, when the user cancels the type-1 warning, or when type 3 lacks the required reception
    ''' states. An unchecked marker is deactivated and nothing else is written. On success
    ''' _SaisieEnregistree is set.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Dim FlagAttenteReception As Boolean
        Dim FlagElementRecu As Boolean

        FlagAttenteReception = False
        FlagElementRecu = False

        'nouveau marqueur
        If chk_ActiveMarqueur.Checked Then
            ' A record that does not exist yet is created under _NumMarqueur; if creation fails
            ' the save stops there.
            If Not _oClasseGestion.EstCharger Then
                If Not _oClasseGestion.Ajouter(_NumMarqueur) Then
                    Return False
                End If
            End If
            ClasseGestion.Enregistrement.FLAG_ACTIF = True
        Else
            ' Deactivating returns early, so label, type and visual settings are left as they are
            ' in the record; the refresh flag is raised because display changes.
            _oClasseGestion.Desactive()
            _SaisieEnregistree = True
            _blnForceActualisation = True
            Return True
        End If

        'Controle de changement multi-état, multi-état avec attente || multi-état avec attente,multi-état || multi-état avec attente, indicatif
        If rad_TypeMarqueur_1.Checked AndAlso ClasseGestion.Enregistrement.TYPE_MARQUEUR <> 1 Then
            If MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#2681", "Attention, ce changement de configuration amènera la perte de toutes les informations précédemment saisies sur ce marqueur."), "DirectPlanning 2", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Cancel Then
                Return False
            Else
                _oClasseGestion.ChangementType = True
            End If
        Elseif rad_TypeMarqueur_3.Checked Then
            ' Type 3 is valid only if the enabled states include at least one "waiting" (0) and
            ' one "received" (1). For example, enabled states with values 0, 0 fail, while 0, 1
            ' pass; disabled states are ignored.
            For Ind As Integer = 1 To 5
                If _tab_chk_Etat_Active(Ind - 1).Checked Then
                    If Convert.ToInt16(_tab_cbo_Etat_Reception(Ind - 1).SelectedIndex) = 0 Then 'est en attente de réception
                        FlagAttenteReception = True
                    Elseif Convert.ToInt16(_tab_cbo_Etat_Reception(Ind - 1).SelectedIndex) = 1 Then 'est considéré comme réception
                        FlagElementRecu = True
                    End If
                End If
            Next Ind
            If Not (FlagAttenteReception And FlagElementRecu) Then
                MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#2682", "Attention, vous devez à minima avoir un état en 'Attente de réception' et un état 'Elément reçu'."), _
                                "DirectPlanning 2", MessageBoxButtons.OKCancel, MessageBoxIcon.Error)
                Return False
            End If
        End If

        ' From here on, each field is compared with its stored value before being overwritten, and
        ' any difference raises _blnForceActualisation so the caller knows the display must be
        ' rebuilt.
        With ClasseGestion.Enregistrement
            'Caractéristique
            .LABEL_MARQUEUR = Trim(txt_Label_Marqueur.BoxText)

            If rad_TypeMarqueur_1.Checked Then
                If .TYPE_MARQUEUR <> 1 Then _blnForceActualisation = True
                .TYPE_MARQUEUR = 1
            ElseIf rad_TypeMarqueur_2.Checked Then
                If .TYPE_MARQUEUR <> 2 Then _blnForceActualisation = True
                .TYPE_MARQUEUR = 2
            Else
                If .TYPE_MARQUEUR <> 3 Then _blnForceActualisation = True
                .TYPE_MARQUEUR = 3
            End If

            ' The alert flag and colour are kept only for type 3 with the checkbox ticked; in
            ' every other case they are stored as False and -1.
            If .TYPE_MARQUEUR = 3 Then
                If chk_Alerte_Element_Non_Recu.Checked Then
                    If Not .FLAG_ALERTE_ELEMENT_NON_RECU OrElse Not .COULEUR_ALERTE = pic_Couleur_Alerte.BackColor.ToArgb Then _blnForceActualisation = True
                    .FLAG_ALERTE_ELEMENT_NON_RECU = True
                    .COULEUR_ALERTE = pic_Couleur_Alerte.BackColor.ToArgb()
                Else
                    If .FLAG_ALERTE_ELEMENT_NON_RECU Then _blnForceActualisation = True
                    .FLAG_ALERTE_ELEMENT_NON_RECU = False
                    .COULEUR_ALERTE = -1
                End If
            Else
                .FLAG_ALERTE_ELEMENT_NON_RECU = False
                .COULEUR_ALERTE = -1
            End If

            ' When the inactive marker is invisible, its colour is stored as white, so a later
            ' switch back to a visible inactive marker starts from white.
            If Not .FLAG_INACTIF_VISIBLE = rad_Inactif_Couleur.Checked Then
                _blnForceActualisation = True
            End If
            .FLAG_INACTIF_VISIBLE = rad_Inactif_Couleur.Checked
            If .FLAG_INACTIF_VISIBLE Then
                If Not .COULEUR_INACTIF = pic_Couleur_Inactif.BackColor.ToArgb Then _blnForceActualisation = True
                .COULEUR_INACTIF = pic_Couleur_Inactif.BackColor.ToArgb()
            Else
                If Not .COULEUR_INACTIF = Color.White.ToArgb Then _blnForceActualisation = True
                .COULEUR_INACTIF = Color.White.ToArgb()
            End If

            'Caractéristique
            If .TYPE_MARQUEUR = 1 Then
                ' For type 1 the simple colour and motif come from the indicative swatch, and all
                ' five state slots are blanked to "", -1, -1 and 0.
                If Not .COULEUR_SIMPLE = pic_Couleur_Etat_Simple.BackColor.ToArgb Or .MOTIF_SIMPLE <> pic_Motif_Etat_Simple.Tag Then _blnForceActualisation = True
                .COULEUR_SIMPLE = pic_Couleur_Etat_Simple.BackColor.ToArgb()
                .MOTIF_SIMPLE = CType(pic_Motif_Etat_Simple.Tag, Short)
                For ind As Integer = 1 To 5
                    .LABEL_ETAT(ind) = ""
                    .COULEUR_ETAT(ind) = -1
                    .MOTIF_ETAT(ind) = -1
                    .RECEPTION_ELEMENT_ETAT(ind) = 0
                Next
                .FLAG_PORTEE_ETENDUE = ClasseGestion.Enregistrement.FLAG_PORTEE_ETENDUE
                .NUM_ENTITE_PORTEE = ClasseGestion.Enregistrement.NUM_ENTITE_PORTEE
            Else
                ' For multi-state types the simple fields are cleared. Each enabled state stores
                ' its label, its displayed colour (equal to its Tag colour while enabled) and its
                ' motif Tag. Disabled states are cleared.
                .COULEUR_SIMPLE = -1
                .MOTIF_SIMPLE = -1
                For Ind As Integer = 1 To 5
                    If _tab_chk_Etat_Active(Ind - 1).Checked Then
                        .LABEL_ETAT(Ind) = _tab_txt_Etat_Label(Ind - 1).BoxText
                        If .LABEL_ETAT(Ind).Length = 0 Then
                            ' An enabled state saved without a name gets the localised "Etat n"
                            ' label; for example, an empty third state becomes "Etat 3".
                            .LABEL_ETAT(Ind) = _oLocal.GetText(My.Resources.ID_RES, "_#0057", "Etat %1", Ind.ToString)
                        End If
                        If Not .COULEUR_ETAT(Ind) = _tab_pic_Etat_Couleur(Ind - 1).BackColor.ToArgb OrElse Not .MOTIF_ETAT(Ind) = CType(_tab_pic_Etat_Motif(Ind - 1).Tag, Short) Then _blnForceActualisation = True
                        .COULEUR_ETAT(Ind) = _tab_pic_Etat_Couleur(Ind - 1).BackColor.ToArgb()
                        .MOTIF_ETAT(Ind) = CType(_tab_pic_Etat_Motif(Ind - 1).Tag, Short)
                    Else
                        .LABEL_ETAT(Ind) = ""
                        .COULEUR_ETAT(Ind) = -1
                        .MOTIF_ETAT(Ind) = -1
                    End If
                Next Ind
                ' Type 2 does not use reception tracking, so every reception value is reset to 0.
                If .TYPE_MARQUEUR = 2 Then
                    For Ind As Integer = 1 To 5
                        .RECEPTION_ELEMENT_ETAT(Ind) = 0
                    Next Ind
                    .FLAG_PORTEE_ETENDUE = ClasseGestion.Enregistrement.FLAG_PORTEE_ETENDUE
                    .NUM_ENTITE_PORTEE = ClasseGestion.Enregistrement.NUM_ENTITE_PORTEE
                Else
                    ' Type 3 stores the combo index for enabled states and 0 for disabled ones.
                    For Ind As Integer = 1 To 5
                        If _tab_chk_Etat_Active(Ind - 1).Checked Then
                            If Not .RECEPTION_ELEMENT_ETAT(Ind) = Convert.ToInt16(_tab_cbo_Etat_Reception(Ind - 1).SelectedIndex) Then _blnForceActualisation = True
                            .RECEPTION_ELEMENT_ETAT(Ind) = Convert.ToInt16(_tab_cbo_Etat_Reception(Ind - 1).SelectedIndex)
                            If .RECEPTION_ELEMENT_ETAT(Ind) = 0 Then
                                FlagAttenteReception = True
                            Elseif .RECEPTION_ELEMENT_ETAT(Ind) = 1 Then
                                FlagElementRecu = True
                            End If
                        Else
                            .RECEPTION_ELEMENT_ETAT(Ind) = 0
                        End If
                    Next Ind
                    ' Type 3 always drops the extended scope, which matches the warning in
                    ' Action_Activer_TypeMarqueur and the scope button being disabled for this
                    ' type.
                    .FLAG_PORTEE_ETENDUE = False
                    .NUM_ENTITE_PORTEE = 0
                End If
            End If

            ' The marker label must not be empty; an empty label is replaced by the localised
            ' "Marqueur n", where n is the marker number.
            If ClasseGestion.Enregistrement.LABEL_MARQUEUR.Length = 0 Then
                'avoir forcement un label
                ClasseGestion.Enregistrement.LABEL_MARQUEUR = _oLocal.GetText(My.Resources.ID_RES, "_#0052", "Marqueur %1", ClasseGestion.Enregistrement.NUM_MARQUEUR)
            End If

        End With

        _SaisieEnregistree = True
        Return True
    End Function
#End Region

#Region "Traitement des actions utilisateurs"
    ''' <summary>
    ''' Applies the rules that depend on the selected type. The type-change handler passes
    ''' p_TypePrecedent, the radio that has just been unchecked, so this method can restore that
    ''' radio if the user refuses the switch to type 3. Called with no argument, as on load, it
    ''' never asks anything.
    ''' </summary>
    Private Sub Action_Activer_TypeMarqueur(Optional ByVal p_TypePrecedent As RadioButton = Nothing)
        Dim VarMessage As String = String.Empty
        Dim ind As Integer

        If rad_TypeMarqueur_3.Checked Then
            ' The first warning line is added only when the stored type is 2, so VarMessage is
            ' non-empty exactly for a switch from 2 to 3.
            If ClasseGestion.Enregistrement IsNot Nothing AndAlso ClasseGestion.Enregistrement.TYPE_MARQUEUR = 2 Then
                VarMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2683", "Le passage du marqueur en multi-état avec attente de réception va le désactiver de toutes les tâches sur lesquelles il est actif.%/")
            End If
            ' The question is asked only for a loaded record with extended scope and only when the
            ' call came from a type change. Answering No rechecks the previous radio, which raises
            ' CheckedChanged again and reapplies that type's rules.
            If ClasseGestion.Enregistrement IsNot Nothing AndAlso ClasseGestion.Enregistrement.FLAG_PORTEE_ETENDUE AndAlso Not IsNothing(p_TypePrecedent) Then
                If MessageBox.Show(VarMessage & _oBag.Local.GetText(My.Resources.ID_RES, "_#2684", "Le passage du marqueur en multi-état avec attente de réception d'un élément va désactiver la portée du marqueur.%/Voulez-vous continuer ?"), _
                                "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    p_TypePrecedent.Checked = True
                    Exit Sub
                Else
                    ' ChangementType is set only when the 2-to-3 warning was part of the confirmed
                    ' message.
                    If VarMessage.TrimEnd.Length > 0 Then
                        ClasseGestion.ChangementType = True
                    End If
                End If
            End If

            ' For type 3 the alert option is enabled and the scope button is disabled. The alert
            ' swatch shows its Tag colour only when the alert is ticked, otherwise the form
            ' background.
            chk_Alerte_Element_Non_Recu.Enabled = True
            lbl_Alerte_Couleur.Enabled = True
            btn_Portee.Enabled = False
            If chk_Alerte_Element_Non_Recu.Checked Then
                pic_Couleur_Alerte.BackColor = CType(pic_Couleur_Alerte.Tag, Color)
            Else
                pic_Couleur_Alerte.BackColor = Me.BackColor
            End If
        Else
            ' For types 1 and 2 the scope button is enabled, the alert controls are disabled and
            ' the alert swatch is greyed out.
            btn_Portee.Enabled = True
            chk_Alerte_Element_Non_Recu.Enabled = False
            lbl_Alerte_Couleur.Enabled = False
            pic_Couleur_Alerte.BackColor = Me.BackColor
        End If

        ' Type 1 shows the indicative visual group; the multi-state types show the state grid,
        ' with the reception column visible only for type 3.
        If rad_TypeMarqueur_1.Checked Then
            grp_Visuel_Indicatif_Actif.Visible = True
            grp_Visuel_MultiEtat_Actif.Visible = False
            btn_Complement.Enabled = False
        Else
            grp_Visuel_Indicatif_Actif.Visible = False
            grp_Visuel_MultiEtat_Actif.Visible = True
            btn_Complement.Enabled = True

            If rad_TypeMarqueur_2.Checked Then
                lbl_Etat_Reception.Visible = False
                For ind = 0 To 4
                    _tab_cbo_Etat_Reception(ind).Visible = False
                Next ind
            Else
                lbl_Etat_Reception.Visible = True
                For ind = 0 To 4
                    _tab_cbo_Etat_Reception(ind).Visible = True
                Next ind
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enables or greys out each state row from its checkbox. An enabled row shows its Tag colour
    ''' and a white motif background. Because the Paint handler draws the hatch only on a white
    ''' background, greying a row also hides its motif.
    ''' </summary>
    Private Sub Action_Activer_MultiEtat()
        Dim Ind As Integer

        For Ind = 0 To 4
            If _tab_chk_Etat_Active(Ind).Checked Then
                _tab_txt_Etat_Label(Ind).ReadOnly = False
                _tab_pic_Etat_Couleur(Ind).BackColor = CType(_tab_pic_Etat_Couleur(Ind).Tag, Color)
                _tab_pic_Etat_Motif(Ind).BackColor = Color.White
                _tab_pic_Etat_Motif(Ind).Refresh()

                _tab_cbo_Etat_Reception(Ind).Enabled = True
            Else
                _tab_txt_Etat_Label(Ind).ReadOnly = True
                _tab_pic_Etat_Couleur(Ind).BackColor = Me.BackColor
                _tab_pic_Etat_Motif(Ind).BackColor = Me.BackColor
                _tab_pic_Etat_Motif(Ind).Refresh()

                _tab_cbo_Etat_Reception(Ind).Enabled = False
            End If
        Next Ind
    End Sub
    ''' <summary>
    ''' Enables or disables every input group from the activation checkbox. Turning the marker off
    ''' also clears the label and the indicative motif, so turning it back on starts from an empty
    ''' name.
    ''' </summary>
    Private Sub Action_Activer_Marqueur()

        If chk_ActiveMarqueur.Checked Then
            txt_Label_Marqueur.Enabled = True
            grp_TypeMarqueur.Enabled = True
            grp_Visuel_Inactif.Enabled = True
            grp_Visuel_MultiEtat_Actif.Enabled = True
            grp_Visuel_Indicatif_Actif.Enabled = True
            grp_Avance.Enabled = True
        Else
            txt_Label_Marqueur.Enabled = False
            grp_TypeMarqueur.Enabled = False
            grp_Visuel_Inactif.Enabled = False
            grp_Visuel_MultiEtat_Actif.Enabled = False
            grp_Visuel_Indicatif_Actif.Enabled = False
            grp_Avance.Enabled = False
            pic_Couleur_Etat_Simple.BackColor = Color.White
            pic_Motif_Etat_Simple.BackColor = Color.White
            pic_Motif_Etat_Simple.Tag = -1
            txt_Label_Marqueur.BoxText = String.Empty
        End If

    End Sub
    ''' <summary>
    ''' Shows the stored inactive colour only when a visible inactive colour is selected; otherwise
    ''' the swatch matches the form background.
    ''' </summary>
    Private Sub Action_Activer_Inactif()

        If rad_Inactif_Couleur.Checked Then
            pic_Couleur_Inactif.BackColor = CType(pic_Couleur_Inactif.Tag, Color)
        Else
            pic_Couleur_Inactif.BackColor = Me.BackColor
        End If

    End Sub
    ''' <summary>
    ''' Choosing "received" on one slot sets every later slot to "received" too. For example, a
    ''' change on index 1 sets indices 2, 3 and 4 to 1. Each assignment can raise
    ''' SelectedIndexChanged again, which repeats the same forward fill. Choosing "waiting" changes
    ''' nothing else.
    ''' </summary>
    Private Sub Action_Changer_Etat_Reception(ByVal p_Index_Change As Integer)
        Dim ind As Integer
        If _tab_cbo_Etat_Reception(p_Index_Change).SelectedIndex = 1 Then
            For ind = p_Index_Change + 1 To _tab_cbo_Etat_Reception.GetUpperBound(0)
                _tab_cbo_Etat_Reception(ind).SelectedIndex = 1
            Next ind
        End If

    End Sub

    ''' <summary>
    ''' Opens the colour picker seeded with the swatch's current colour. On OK the colour goes into
    ''' both BackColor and Tag, so greying and restoring keep the choice; on cancel the swatch is
    ''' untouched. The dialog is disposed explicitly because a form shown with ShowDialog is not
    ''' disposed when it closes.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker(ByVal p_box As PictureBox)
        Dim obj As New frmColorPicker

        obj.StartPosition = FormStartPosition.CenterScreen
        obj.ShowInTaskbar = False

        Call obj.Formulaire_Configurer(_oPalette, p_box.BackColor)
        If obj.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            p_box.BackColor = obj.CouleurChoisie
            p_box.Tag = obj.CouleurChoisie
        End If
        obj.Dispose()

    End Sub
    ''' <summary>
    ''' Opens the hatch picker seeded with the swatch Tag read as a HatchStyle. On OK the new style
    ''' replaces the Tag and Refresh repaints the swatch through the Paint handler.
    ''' </summary>
    Private Sub Action_Ouvrir_HatchPicker(ByVal p_box As PictureBox)
        Dim obj As New frmHatchPicker

        obj.StartPosition = FormStartPosition.CenterScreen
        Call obj.Formulaire_Configurer(CType(p_box.Tag, Drawing2D.HatchStyle))
        If obj.ShowDialog() = Windows.Forms.DialogResult.OK Then
            p_box.Tag = obj.MotifChoisi
            p_box.Refresh()
        End If
        obj.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the scope dialog on the current record. For type 3 extended scope is turned off on the
    ''' record at once and the dialog opens in delete mode; other types use the form's own mode. The
    ''' dialog result is not used here.
    ''' </summary>
    Private Sub Action_Ouvrir_frmPortee()
        Dim Frm As New frmConfigMarqueurPortee(_oBag, _oPlanning)
        If rad_TypeMarqueur_3.Checked Then
            ClasseGestion.Enregistrement.FLAG_PORTEE_ETENDUE = False

            Frm.Formulaire_Configurer(eModeSaisie.Suppression, ClasseGestion.Enregistrement)
        Else
            Frm.Formulaire_Configurer(Me._ModeSaisie, ClasseGestion.Enregistrement)
        End If

        If Frm.ShowDialog = Windows.Forms.DialogResult.OK Then
        End If
        Frm.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the multi-state complement dialog on the current record in the form's mode; the result
    ''' is not used here.
    ''' </summary>
    Private Sub Action_Ouvrir_frmControles()
        Dim Frm As New frmConfigMarqueurControles(_oBag)

        Frm.Formulaire_Configurer(Me._ModeSaisie, ClasseGestion.Enregistrement)
        If Frm.ShowDialog = Windows.Forms.DialogResult.OK Then
        End If
        Frm.Dispose()
    End Sub
#End Region

#Region "Action directe sur objet (check, écouteur...)"
    ''' <summary>
    ''' Every handler below does nothing until _FormulaireCharge is set, so control changes made
    ''' while loading do not run actions. Toggling activation always raises the refresh flag.
    ''' </summary>
    Private Sub chk_ActiveMarqueur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_ActiveMarqueur.CheckedChanged
        If _FormulaireCharge Then
            Call Me.Action_Activer_Marqueur()
            _blnForceActualisation = True
        End If

    End Sub
    ''' <summary>
    ''' A radio button raises CheckedChanged both when it gets checked and when it gets unchecked;
    ''' the unchecked one is passed along so that a refused switch can restore it.
    ''' </summary>
    Private Sub rad_TypeMarqueur_x_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_TypeMarqueur_3.CheckedChanged, rad_TypeMarqueur_2.CheckedChanged, rad_TypeMarqueur_1.CheckedChanged
        If _FormulaireCharge Then
            If Not CType(sender, RadioButton).Checked Then
                Call Me.Action_Activer_TypeMarqueur(CType(sender, RadioButton))
            Else
                Call Me.Action_Activer_TypeMarqueur()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ticking or unticking the alert reruns the type rules, which show or grey out the alert
    ''' swatch.
    ''' </summary>
    Private Sub chk_Alerte_Element_Non_Recu_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Alerte_Element_Non_Recu.CheckedChanged
        If _FormulaireCharge Then
            Call Me.Action_Activer_TypeMarqueur()
        End If
    End Sub
    Private Sub chk_Etat_Active_x_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Active_Etat_1.CheckedChanged, chk_Active_Etat_5.CheckedChanged, chk_Active_Etat_4.CheckedChanged, chk_Active_Etat_3.CheckedChanged, chk_Active_Etat_2.CheckedChanged
        If _FormulaireCharge Then
            Call Me.Action_Activer_MultiEtat()
        End If
    End Sub
    Private Sub rad_Inactif_x_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_Inactif_Invisible.CheckedChanged, rad_Inactif_Couleur.CheckedChanged
        If _FormulaireCharge Then
            Call Me.Action_Activer_Inactif()
        End If
    End Sub
    ''' <summary>
    ''' The slot index comes from the combo Tag set in Formulaire_Charger_Valeurs_Fixes.
    ''' </summary>
    Private Sub cbo_Etat_Reception_1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Etat_Reception_4.SelectedIndexChanged, cbo_Etat_Reception_3.SelectedIndexChanged, cbo_Etat_Reception_2.SelectedIndexChanged, cbo_Etat_Reception_1.SelectedIndexChanged
        If _FormulaireCharge Then
            Call Action_Changer_Etat_Reception(CInt(Val(CType(sender, ComboBox).Tag)))
        End If
    End Sub

#End Region

#Region "Evènements souris"
    ''' <summary>
    ''' Draws the hatch stored in the swatch Tag, but only when the swatch background is white,
    ''' which Action_Activer_MultiEtat uses to mark an enabled row.
    ''' </summary>
    Private Sub pic_Motif_Etat_Indicatif_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic_Motif_Etat_Simple.Paint, pic_Motif_Etat_5.Paint, pic_Motif_Etat_4.Paint, pic_Motif_Etat_3.Paint, pic_Motif_Etat_2.Paint, pic_Motif_Etat_1.Paint
        Dim myBrush As System.Drawing.Brush

        If CType(sender.backcolor, Color) = Color.White Then
            myBrush = _oCouleurBlanche.GetBrush(sender.Tag)
            e.Graphics.FillRectangle(myBrush, pic_Motif_Etat_Simple.ClientRectangle)
            myBrush = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The alert colour can be changed only for type 3 with the alert ticked, matching when its
    ''' swatch is shown.
    ''' </summary>
    Private Sub pic_Couleur_Alerte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Alerte.Click
        If rad_TypeMarqueur_3.Checked AndAlso chk_Alerte_Element_Non_Recu.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Alerte)
        End If
    End Sub
    ''' <summary>
    ''' The inactive colour can be changed only when a visible inactive colour is selected.
    ''' </summary>
    Private Sub pic_Couleur_Inactif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Inactif.Click
        If rad_Inactif_Couleur.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Inactif)
        End If
    End Sub
    ''' <summary>
    ''' The indicative swatches have no guard here; they can be used only while their group is
    ''' enabled.
    ''' </summary>
    Private Sub pic_Couleur_Etat_Indicatif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Etat_Simple.Click
        Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Etat_Simple)
    End Sub
    Private Sub pic_Motif_Etat_Indicatif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Motif_Etat_Simple.Click
        Call Me.Action_Ouvrir_HatchPicker(pic_Motif_Etat_Simple)
    End Sub
    ''' <summary>
    ''' Each state's colour and motif swatches open a picker only while that state's checkbox is
    ''' ticked, matching the greyed display of disabled rows.
    ''' </summary>
    Private Sub pic_Couleur_Etat_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Etat_1.Click
        If chk_Active_Etat_1.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Etat_1)
        End If
    End Sub
    Private Sub pic_Couleur_Etat_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Etat_2.Click
        If chk_Active_Etat_2.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Etat_2)
        End If
    End Sub
    Private Sub pic_Couleur_Etat_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Etat_3.Click
        If chk_Active_Etat_3.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Etat_3)
        End If
    End Sub
    Private Sub pic_Couleur_Etat_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Etat_4.Click
        If chk_Active_Etat_4.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Etat_4)
        End If

    End Sub
    Private Sub pic_Couleur_Etat_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Couleur_Etat_5.Click
        If chk_Active_Etat_5.Checked Then
            Call Me.Action_Ouvrir_ColorPicker(pic_Couleur_Etat_5)
        End If
    End Sub

    Private Sub pic_Motif_Etat_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Motif_Etat_1.Click
        If chk_Active_Etat_1.Checked Then
            Call Me.Action_Ouvrir_HatchPicker(pic_Motif_Etat_1)
        End If
    End Sub
    Private Sub pic_Motif_Etat_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Motif_Etat_2.Click
        If chk_Active_Etat_2.Checked Then
            Call Me.Action_Ouvrir_HatchPicker(pic_Motif_Etat_2)
        End If
    End Sub
    Private Sub pic_Motif_Etat_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Motif_Etat_3.Click
        If chk_Active_Etat_3.Checked Then
            Call Me.Action_Ouvrir_HatchPicker(pic_Motif_Etat_3)
        End If
    End Sub
    Private Sub pic_Motif_Etat_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Motif_Etat_4.Click
        If chk_Active_Etat_4.Checked Then
            Call Me.Action_Ouvrir_HatchPicker(pic_Motif_Etat_4)
        End If
    End Sub
    Private Sub pic_Motif_Etat_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Motif_Etat_5.Click
        If chk_Active_Etat_5.Checked Then
            Call Me.Action_Ouvrir_HatchPicker(pic_Motif_Etat_5)
        End If

    End Sub

    ''' <summary>
    ''' Opens the scope dialog; the button is enabled only for types 1 and 2.
    ''' </summary>
    Private Sub btn_Portee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Portee.Click
        Call Me.Action_Ouvrir_frmPortee()
    End Sub
    ''' <summary>
    ''' Opens the complement dialog; the button is enabled only for the multi-state types.
    ''' </summary>
    Private Sub btn_Complement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Complement.Click
        Call Me.Action_Ouvrir_frmControles()
    End Sub
#End Region

End Class
