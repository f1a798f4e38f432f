Imports DirectPlanning.dsTacheMarqueur0.TACHE_MARQUEURRow
Imports CalreVo.Kernel


Public Class frmDetailMarqueur
    Inherits frmAdvDetailRoot

#Region " Declaration "

    'Gestion de la palette des couleurs DirectPLanning
    Dim _oPalette As New claPaletteDP

    'pinceau servant à dessiner un champ inactif (marqueur d'étape)
    Dim _InactiveBrush As Brush

    'Classe de gestion 2nde,
    Private _oAppGestionTache As claAppGestionTache

    Private _oclaConfigMarqueur As claAppgestionConfigMarqueur
    Private _NumMarqueur As Short

    'Flag gérant le changement de l'état courant
    Private _Flag_Existe_etat As Boolean = False
    ''' <summary>
    ''' Grows by 26 px for each state that has a label.
    ''' </summary>
    Private _Hauteur_rad_etat As Integer = 0

    'Flag gérant le changement de la zone variable paramétrable
    Private _Flag_Existe_Zones_Parametrables As Boolean = False
    ''' <summary>
    ''' Starts at 30 and grows by 26 px per labelled extra field. It ends up as pan_Droite's height.
    ''' </summary>
    Private _Hauteur_Zones_Parametrables As Integer = 0

    ' gérant le changement de l'état courant et de la couleur
    ' lié à une radio box, programmatiquement initialisés
    Private _tab_rad_Etat(4) As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Both arrays have five slots, 0 to 4, for states 1 to 5. They stay Nothing until
    ''' f_Formulaire_Configurer_Etat runs and are filled only when TYPE_MARQUEUR is not 1, so every
    ''' access is guarded by the type.
    ''' </summary>
    Private _tab_pic_Etat(4) As System.Windows.Forms.PictureBox

    Private _Flag_Initialiser_Heure_Reception_Prevue As Boolean = False

    Private _blnActualisePlanning As Boolean

#End Region

#Region " Constructeur(s) "
    ''' <summary>
    ''' Constructor for the designer only. It sets no bag, planning or brush.
    ''' </summary>
    Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        ' Ajoutez après l'appel InitializeComponent() tout code d'initialisation
    End Sub 'New

    Sub New(ByRef p_oBag As claBag, _
            ByRef p_oPlanning As DirectPlanning.AppLayer.ClaAppPlanning, _
            ByRef p_frmListeParent As frmAdvListeRoot)

        ' The base constructor runs before InitializeComponent, so _oLocal is ready for the window
        ' title.
        MyBase.New(p_oBag, p_oPlanning, p_frmListeParent)
        ' ajout ext 14/09/05

        _strTitreFenetre = _oLocal.GetText _
            (ID_RES, "_#0913", "Marqueur")

        'ajout ext 10/07/06
        _oPalette = New claPaletteDP
        'gestion de la couleur du fond champ inactif
        _InactiveBrush = New System.Drawing.Drawing2D.HatchBrush _
            (System.Drawing.Drawing2D.HatchStyle.LargeCheckerBoard, _
            System.Drawing.Color.White, _
            System.Drawing.Color.LightGray)
        ' End of ajout ext 10/07/06


        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        ' Ajoutez après l'appel InitializeComponent() tout code d'initialisation

    End Sub 'New

#End Region

#Region " Propriétés "

    Public ReadOnly Property ClasseGestion() As claAppGestionTacheMarqueur
        Get
            Return _oClassGestion
        End Get
    End Property

    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return Me._blnActualisePlanning
        End Get
    End Property

#End Region

#Region " Methode Privée ( Form ) "

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        lin_Etat.Text = _oLocal.GetText(ID_RES, "_#1674", "Etat courant")
        lin_Reception.Text = _oLocal.GetText(ID_RES, "_#1675", "Réception de l'élément")
        lin_complement.Text = _oLocal.GetText(ID_RES, "_#1676", "Données complémentaires")
        lbl_Label_Reception_Statut.Text = _oLocal.GetText(ID_RES, "_#1677", "Statut")
        dat_Reception_prevue.LabelText = _oLocal.GetText(ID_RES, "_#1678", "Date de réception prévue")
        dat_Reception_effective.LabelText = _oLocal.GetText(ID_RES, "_#1679", "Date de réception effective")

        pad_Memo.ToolBarText = _oLocal.GetText(ID_RES, "_#1378", "Notes")
        frmMain.DefInstance.WinMain.Localiser_NotePad(Me.pad_Memo)
    End Sub

    ''' <summary>
    ''' strLibelleMarqueur is read before the null check, so Formulaire_Configurer must have set the
    ''' configuration first. The creation title leaves out the marker label.
    ''' </summary>
    Protected Overrides Sub Formulaire_Gestion_Titre()

        Dim strLibelleMarqueur As String = _
            Me._oclaConfigMarqueur.Enregistrement.LABEL_MARQUEUR

        If Me._oClassGestion IsNot Nothing _
            AndAlso Me._oClassGestion.EstCharger Then

            Select Case Me._ModeSaisie

                Case eModeSaisie.CREATION
                    Me.Text = Me._oBag.Local.GetText _
                        (ID_RES, _
                        "_#0105", "Création : %1", _
                        _strTitreFenetre)
                Case eModeSaisie.MODIFICATION
                    Me.Text = Me._oBag.Local.GetText _
                        (ID_RES, _
                        "_#1521", "Modification : %1 < %2 >", _
                        _strTitreFenetre, strLibelleMarqueur)
                Case eModeSaisie.CONSULTATION
                    Me.Text = Me._oBag.Local.GetText _
                        (ID_RES, _
                        "_#1523", "Consultation : %1 < %2 >", _
                        _strTitreFenetre, strLibelleMarqueur)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads the management object for marker p_NumMarqueur of the task, sizes the form to the
    ''' states, reception block and extra fields in use, then loads the data. Returns False when the
    ''' marker cannot be loaded.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, _
        ByRef p_oGestionTache As claAppGestionTache, _
        ByVal p_NumMarqueur As Short) As Boolean

        Dim blnAfficherReception As Boolean = False


        Dim intWidthFlow As Integer
        Dim intHeightFlow_Ancien_Height As Integer = 0
        Dim intHeightRécept_Hauteur As Integer = 0


        '-------------------------------------------------------------------------------
        ' Chargement de la classe de gestion
        '-------------------------------------------------------------------------------
        ' Configuration de la classe de gestion
        Me._oAppGestionTache = p_oGestionTache
        Me._NumMarqueur = p_NumMarqueur
        ' This returns Nothing when the marker cannot be loaded. The reason is read from
        ' Dernier_Message.
        Me._oClassGestion = p_oGestionTache.ColGestionMarqueurs.GetObjetGestionMarqueur(p_NumMarqueur)

        If Me._oClassGestion Is Nothing Then
            MessageBox.Show(Me, _
                "Internal Error - " & _
                "Chargement impossible de l'objet de gestion du marqueur" & _
                System.Environment.NewLine & _
                p_oGestionTache.ColGestionMarqueurs.Dernier_Message, _
                "DirectPlanning 2", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False
        End If

        ' The configuration must be set before the base configuration and the routines below,
        ' because Formulaire_Gestion_Titre and Formulaire_Agencer read it.
        Me._oclaConfigMarqueur = Me.ClasseGestion.ConfigMarqueur

        '-------------------------------------------------------------------------------
        ' appel de la configuration du formulaire parent
        '-------------------------------------------------------------------------------
        MyBase.Formulaire_Configurer(p_Mode, Nothing)

        ' DEBUT CONFIGURATION DES ELEMENTS VISIBLES DU FORMULAIRE
        '-------------------------------------------------------------------------------

        ' Configure les champs de l'état courant
        '---------------------------------------
        Me.pan_table_Etat.SuspendLayout()
        ' Layout is suspended while the state rows are added and resumed near the end of this
        ' function.
        Me.f_Formulaire_Configurer_Etat()

        'Configure les champs de la zone de réception
        '---------------------------------------------

        Me.f_Formulaire_Configurer_Zones_Parametrables()

        ' Only type 3 shows the reception block. Type 1 has no states, and type 2 has states
        ' without reception.
        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR < 3 Then
            Me.lin_Reception.Visible = False
            Me.pan_Reception.Visible = False
        Else
            blnAfficherReception = True
            Me.lin_Reception.Visible = True
            Me.pan_Reception.Visible = True
        End If

        ' Configure les données complémentaires
        '--------------------------------------

        intWidthFlow = Me.pan_flow_Gauche.Width
        intHeightFlow_Ancien_Height = Me.pan_flow_Gauche.Height
        intHeightRécept_Hauteur = Me.pan_Reception.Height

        ' Height of the left column. It is 0 when there are no states and no reception. Otherwise
        ' it grows by 26 per state, and the reception panel's height comes off when that panel is
        ' hidden. Example: 150 + 3 × 26 = 228, then 228 − 109 = 119 without reception.
        If Not Me._Flag_Existe_etat AndAlso Not blnAfficherReception Then
            'récupération de la hauteur du flow layout panel
            Me.pan_flow_Gauche.Height = 0
        Else
            'Calcule la hauteur de la zone de l'état courant
            If Me._Flag_Existe_etat Then
                Me.pan_flow_Gauche.Height = Me.pan_flow_Gauche.Height + Me._Hauteur_rad_etat
            End If

            '#idéoReception
            'Calcule la hauteur de la zone variable réception
            If Not (blnAfficherReception) Then
                Me.pan_flow_Gauche.Height = Me.pan_flow_Gauche.Height - intHeightRécept_Hauteur
            End If
        End If

        ' The form is resized by the difference between the old left height and the taller of the
        ' two columns. Example: old 150, left 228, right 108 gives +78.
        If Me.pan_flow_Gauche.Height > Me.pan_Droite.Height Then
            Me.Height = Me.Height - intHeightFlow_Ancien_Height + _
                        Me.pan_flow_Gauche.Height
        Else
            Me.Height = Me.Height - intHeightFlow_Ancien_Height + _
                Me.pan_Droite.Height
        End If

        'configure le parateur du bloc information
        '-----------------------------------------
        If Not Me._Flag_Existe_Zones_Parametrables Then
            ' With no extra fields, the right panel is hidden, the memo spans the left column, and
            ' the form narrows to that width plus 10.
            Me.pad_Memo.Left = 2
            Me.pad_Memo.Width = intWidthFlow
            Me.pan_Droite.Visible = False
            Me.Width = intWidthFlow + 10
        End If

        'configuration des zones de notepad
        '----------------------------------
        Me.pad_Memo.BoxWidth = Me.pad_Memo.Width
        Me.pad_Memo.ReadOnly = Not (Me._oPlanning.Utilisateur_Courant.Test_Acces_Restreint)

        'Chargement effectif des données
        If Me._ModeSaisie = eModeSaisie.CREATION Then
            Me.Formulaire_Saisie_Initialiser()
        Else
            Me.Formulaire_Saisie_Charger()
        End If

        ' FIN CONFIGURATION des éléments visibles du formulaire
        '-------------------------------------------------------------------------------

        If Not Me.ClasseGestion.EstNouveau AndAlso Not Me.ClasseGestion.EstCharger Then
            Me.Visible = False
            Return False
        End If

        ' Setting Checked while loading ran no handler because _FormulaireCharge is still False.
        ' These two calls apply the enabling, status and colour effects once, from the loaded
        ' values.
        Me.Action_Activer_Marqueur()

        Me.Action_Changer_Etat()

        Me.Formulaire_Localiser()


        ' The focus choice follows the planning's mode, not this form's _ModeSaisie.
        If Me._oPlanning.ModeSaisie = eModeSaisie.CONSULTATION Then
            Me.ActiveControl = Me.btn_Annuler
        Else
            Me.ActiveControl = Me.chk_ActiveMarqueur
        End If

        ' From here on the CheckedChanged, DateChanged, Validated and click handlers act. Before
        ' this point, values set in code trigger nothing.
        Me._FormulaireCharge = True

        Me.pan_table_Etat.ResumeLayout()

        Return True

    End Function 'Formulaire_Configurer

    ''' <summary>
    ''' Builds the activation label. Extended scope adds the scope entity's label and this task's
    ''' code for that entity.
    ''' </summary>
    Protected Overrides Sub Formulaire_Agencer()

        Dim intNbCarFinal As Integer = 0

        Me.chk_ActiveMarqueur.Text = _
            Me._oLocal.GetText(ID_RES, "_#1680", "Activer le marqueur") & " " & _
            Me._oclaConfigMarqueur.Enregistrement.LABEL_MARQUEUR

        If Me._oclaConfigMarqueur.Enregistrement.FLAG_PORTEE_ETENDUE Then

            If Me._Flag_Existe_Zones_Parametrables Then
                Me.chk_ActiveMarqueur.Text = _
                    Me.chk_ActiveMarqueur.Text & " "
            Else
                ' With no extra fields, the scope text goes on a second line, so the header grows
                ' by 6 px to fit it.
                Me.pan_Haut.Height = Me.pan_Haut.Height + 6
                Me.chk_ActiveMarqueur.Text = _
                    Me.chk_ActiveMarqueur.Text & vbNewLine
            End If

            With Me.chk_ActiveMarqueur
                .Text = .Text & _
                    Me._oLocal.GetText(ID_RES, "_#1681", "pour") & _
                    " " & _
                    Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.GetLabelCode _
                        (Me._oclaConfigMarqueur.Enregistrement.NUM_ENTITE_PORTEE) & _
                    " " & _
                    Me._oAppGestionTache.Enregistrement.COD_ENTITE(Me._oclaConfigMarqueur.Enregistrement.NUM_ENTITE_PORTEE)
            End With

        End If

        ' And does not short-circuit. The memo is read-only here only when the planning is in
        ' consultation and the user has restricted access. Consultation mode of this form then
        ' forces read-only below.
        Me.pad_Memo.ReadOnly = ((Me._oPlanning.ModeSaisie = eModeSaisie.CONSULTATION) And _
            (Me._oPlanning.Utilisateur_Courant.Test_Acces_Restreint))

        If Me._ModeSaisie = eModeSaisie.CONSULTATION Then
            Me.chk_ActiveMarqueur.Enabled = False
            Me.dat_Reception_prevue.ReadOnly = True
            Me.dat_Reception_effective.ReadOnly = True
            Me.pad_Memo.ReadOnly = True

            Me.f_Formulaire_Verrouiller_Zones_Parametrables()
        End If

    End Sub

    ''' <summary>
    ''' In creation mode the row is added first. If adding fails, the form closes as if escaped.
    ''' </summary>
    Protected Sub Formulaire_Saisie_Initialiser()

        If Not Me._oClassGestion.EstCharger Then
            'appel de la methode ajouter
            If Me.ClasseGestion.Ajouter _
                (Me.ClasseGestion.Enregistrement.ID_TACHE, Me._NumMarqueur) Then
                Me._rowDetail = Me._oClassGestion.Enregistrement
                Me._SaisieEnregistree = False
            Else
                Me._Btn_Escape_clic = True
                Me.Close()
            End If
        End If

        'Configuration des données
        Me.Formulaire_Agencer()

        Me.f_Positionne_Donnees_Formulaire()

        Me.chk_ActiveMarqueur.Focus()

    End Sub

    ''' <summary>
    ''' Exits silently when the marker is not loaded. Formulaire_Configurer then returns False.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()

        'chargement effectif du marqueur
        If Not Me._oClassGestion.EstCharger Then
            Exit Sub
        End If

        Me.Formulaire_Agencer()
        Me.f_Positionne_Donnees_Formulaire()

        Me.chk_ActiveMarqueur.Focus()

    End Sub

    ''' <summary>
    ''' Screen values are copied into the record before Valider. Message events are turned off
    ''' during the check so the error text goes back through p_strMessage instead of a message box,
    ''' and they are turned on again on both paths.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean

        Dim intTypeErreur As Integer = -1

        'Récupère les informations de l'écran vers l'enregistrement de la classe
        '-----------------------------------------------------------------------
        Me.f_Positionne_Donnees_Enregistrement()

        'Désactive le message lors du controle d'intégrité de la classe
        Me._oClassGestion.Active_Evenement_Message = False

        'Controle de l'intégrité des données
        '-----------------------------------
        If Not (Me.ClasseGestion.Valider(intTypeErreur)) Then

            Select Case intTypeErreur
                ' Error type 1 sends the focus to the effective date. Any other type sends it to
                ' the activation checkbox.
                Case 1
                    Me.dat_Reception_effective.Focus()

                Case Else
                    Me.chk_ActiveMarqueur.Focus()
            End Select

            'Réactive la gestion des messages lors du controle d'intégrité de la classe
            Me._oClassGestion.Active_Evenement_Message = True
            p_strMessage = Me._oClassGestion.Dernier_Message
            Return False
        End If

        'Réactive la gestion des messages lors du controle d'intégrité de la classe
        Me._oClassGestion.Active_Evenement_Message = True
        Return True
    End Function

    Protected Overrides Sub Formulaire_Saisie_Abandonner()

    End Sub

    ''' <summary>
    ''' State radios are enabled only when the marker is active and the form is not in consultation.
    ''' The header box is hidden for an inactive marker unless the configuration shows inactive
    ''' markers.
    ''' </summary>
    Private Sub Action_Activer_Marqueur()

        Dim blnStatut As Boolean
        Dim i As Integer

        blnStatut = Me.chk_ActiveMarqueur.Checked

        'Configure l'activation : états courants
        '#idéoReception
        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR > 1 Then
            For i = 0 To 4
                Me._tab_rad_Etat(i).Enabled = _
                (blnStatut AndAlso Me._ModeSaisie <> eModeSaisie.CONSULTATION)
            Next
        End If

        '    **** STATUT DE LA RECEPTION ****
        'activation de la réception prévue et effectivce
        Me.pan_Reception.Enabled = blnStatut

        Me.dat_Reception_prevue.Enabled = blnStatut
        Me.dat_Reception_effective.Enabled = blnStatut

        'Configure l'activation de la zone détail et del'icone : champ inactif
        If Not blnStatut AndAlso Not Me._oclaConfigMarqueur.Enregistrement.FLAG_INACTIF_VISIBLE Then
            Me.pic_Etat.Visible = False
        Else
            Me.pic_Etat.Visible = True
        End If

        Me.pic_Etat.Refresh()

    End Sub

    ''' <summary>
    ''' Type 1 has no states and nothing to update. Type 2 only repaints the colour box.
    ''' </summary>
    Private Sub Action_Changer_Etat()

        Dim intNumEtat As Integer
        Dim intRetard As Integer

        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple Then
            Exit Sub
        End If

        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = 3 Then

            intNumEtat = f_Formulaire_Get_NumEtat()

            If Me._oclaConfigMarqueur.Enregistrement.RECEPTION_ELEMENT_ETAT(intNumEtat) = 1 Then
                Me.lbl_Reception_Statut.Text = _
                    Me._oLocal.GetText(ID_RES, "_#1682", "Elément reçu")

                Me.lbl_Reception_Statut.BackColor = Color.LightGreen
                ' This is enabled even when the marker is inactive, but pan_Reception.Enabled =
                ' False still keeps it unusable in that case.
                Me.dat_Reception_effective.Enabled = True
                If Me.dat_Reception_effective.IsNullDate() Then
                    ' A received state with no effective date defaults to the current date and
                    ' time.
                    Me.dat_Reception_effective.BoxDate = Now()
                End If

            Else

                intRetard = 0
                ' Late means a planned date exists and is already past. An empty planned date
                ' always counts as waiting.
                If Not Me.dat_Reception_prevue.IsNullDate AndAlso _
                        Me.dat_Reception_prevue.BoxDate < Now() Then

                    intRetard = 1

                End If

                'test du retard
                If intRetard > 0 Then
                    'signale que le marqueur est en retard
                    Me.lbl_Reception_Statut.Text = _
                        Me._oAppGestionTache.GetLibAlerte_Marqueur(intRetard)

                    Me.lbl_Reception_Statut.BackColor = _
                        Color.FromArgb(Me._oclaConfigMarqueur.Enregistrement.COULEUR_ALERTE)
                Else
                    'informe que le marqueur est en attente de réception
                    Me.lbl_Reception_Statut.Text = _
                        Me._oLocal.GetText(ID_RES, _
                        "_#1683", _
                        "Attente de réception")

                    Me.lbl_Reception_Statut.BackColor = Color.LemonChiffon

                End If

                ' Picking a state that is not a received state clears any effective date already
                ' entered.
                Me.dat_Reception_effective.Enabled = False
                Me.dat_Reception_effective.SetNullDate()
            End If
        End If

        Me.pic_Etat.Refresh()
    End Sub

    Protected Overrides Sub f_Positionne_Donnees_Formulaire()

        'gestion des cases à cocher
        Me.chk_ActiveMarqueur.Checked = True

        'gestion des cases à cocher "état"
        '#idéoReception
        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR > 1 Then
            ' NUM_ETAT must be 1 to 5, because it indexes the five-slot radio array directly.
            Me._tab_rad_Etat(Me.ClasseGestion.Enregistrement.NUM_ETAT - 1).Checked = True
        End If

        'Gestion des dates
        Me.dat_Reception_prevue.SetNullDate()
        Me.dat_Reception_effective.SetNullDate()
        ' Déplace si besoin la date de réception prévue 
        Me._Flag_Initialiser_Heure_Reception_Prevue = True

        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = 3 Then
            'RECEPTION PREVUE
            If Not Me.ClasseGestion.Enregistrement.IsDATE_RECEPTION_PREVUENull Then
                Me.dat_Reception_prevue.BoxDate = Me.ClasseGestion.Enregistrement.DATE_RECEPTION_PREVUE
                Me._Flag_Initialiser_Heure_Reception_Prevue = False
            End If

            'RECEPTION EFFECTIVE
            If Not Me.ClasseGestion.Enregistrement.IsDATE_RECEPTION_EFFECTIVENull Then
                Me.dat_Reception_effective.BoxDate = Me.ClasseGestion.Enregistrement.DATE_RECEPTION_EFFECTIVE
            End If
        End If

        'Gestion des zones variables
        Dim ctlZoneParam As ctlSaisieZoneParametrable
        Dim i As Integer

        ' This relies on the ten designer controls ctl_Zp_1 to ctl_Zp_10 being in pan_Droite,
        ' because a missing name would return Nothing here.
        For i = 1 To 10

            ctlZoneParam = _
            Me.pan_Droite.Controls("ctl_Zp_" & i.ToString)

            ' DONNEE_PARAM is indexed from 1, like the control names.
            ctlZoneParam.Valeur = Me.ClasseGestion.Enregistrement.DONNEE_PARAM(i)

        Next

        'Gestion des données complémentaires
        Me.pad_Memo.BoxRtf = Me.ClasseGestion.Enregistrement.MEMO_MARQUEUR()

    End Sub

    ''' <summary>
    ''' Checks in order: activation, state, the two dates (type 3 only), memo, then extra fields. It
    ''' returns at the first difference found.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean

        ' retourne : Vrai lorsqu une zone a ete modifiee 
        '    sinon : faux lorsqu aucune modification detectée
        ' utilise rowDetail comme enregistrement de comparaison

        Dim intNumEtat As Integer
        Dim i As Integer

        ' Valide le dernier champs ayant le focus
        Me.dat_Reception_effective.Validate()
        Me.dat_Reception_prevue.Validate()
        '-------------------------------------------------------------
        'condition d'activation du marqueur
        '-------------------------------------------------------------
        If Me.chk_ActiveMarqueur.Checked <> Me.ClasseGestion.Enregistrement.FLAG_ACTIF Then
            Return True
        Else

            '-------------------------------------------------------------
            ' condition selon le statut : non existant -  déjà crée
            '-------------------------------------------------------------
            intNumEtat = f_Formulaire_Get_NumEtat()
            If intNumEtat <> Me.ClasseGestion.Enregistrement.NUM_ETAT Then

                Return True
            End If

            '-------------------------------------------------------------
            'Modification de la réception prévue ?
            '-------------------------------------------------------------
            If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = 3 Then

                'RECEPTION PREVUE 
                'AXE RÉFLEXION 
                If Me.ClasseGestion.Enregistrement.IsDATE_RECEPTION_PREVUENull Then
                    'Si la date de reception prévue est null et que l'utilisateur a saisie une date de reception prévue ==> Changement à prendre en compte 
                    If Me.dat_Reception_prevue.IsNullDate = False Then
                        Return True
                    End If
                Else
                    'Si la date de reception prévue n'est pas null et que la date de reception prévue est différente de la date saisie
                    If Me.dat_Reception_prevue.IsNullDate OrElse _
                        (Me.dat_Reception_prevue.BoxDate <> Me.ClasseGestion.Enregistrement.DATE_RECEPTION_PREVUE) Then
                        Return True
                    End If
                End If

                'RECEPTION EFFECTIVE
                'Gestion des contrôles 
                'AXE RÉFLEXION 
                If Me.ClasseGestion.Enregistrement.IsDATE_RECEPTION_EFFECTIVENull Then
                    'Si la date de reception effective est null et que l'utilisateur a saisie une date de reception effective ==> Changement à prendre en compte 
                    If Me.dat_Reception_effective.IsNullDate = False Then
                        Return True
                    End If
                Else
                    'Si la date de reception effective n'est pas null et que la date de reception effective est différente de la date saisie
                    If Me.dat_Reception_effective.IsNullDate OrElse _
                        (Me.dat_Reception_effective.BoxDate <> Me.ClasseGestion.Enregistrement.DATE_RECEPTION_EFFECTIVE) Then
                        Return True
                    End If
                End If

            End If

            '-------------------------------------------------------------
            'Modification du MEMO 
            '-------------------------------------------------------------
            If Me.ClasseGestion.Enregistrement.MEMO_MARQUEUR.Trim.Length = 0 AndAlso _
                Me.pad_Memo.BoxText.Trim.Length > 0 Then
                '--------------------------------------------------------------------------------------------------------------------------
                'Anciennement la comparaison se faisait avec la propriété MEMO_MARQUEUR de la classe de gestion. 
                'Problème : quand on rentre dans le notepad, le texte est affiché mais la propriété MEMO_MARQUEUR de la classe de gestion est vide.
                'La comparaison était faite par rapport au champs MEMO_MARQUEUR 
                'Or la classe de gestion n'est pas mise à jour car la méthode f_Positionne_Donnees_Enregistrement n'a pas été appelée. (méthode appelée 
                'lorsque l'on clique sur le bouton OK). Cela entrainait donc cette erreur.
                'Cas d'une fiche marqueur avec 1 memo : 
                '1 - Utilisateur ouvre la fiche détail 
                '2 - Utilisateur initialise la zone de détail
                '3 - Utilisateur ajoute un texte dans la zone memo (Modification ajoutée)
                '4 - Utilisateur clique le bouton cancel (car pas envie de sauvegarder la modification) 
                '5 - Utilisateur a pourtant quand même la message box lui demandant s'il désire sauvegarder les données 
                '    L'application compare la propriété MEMO_MARQUEUR de la classe de gestion avec le memo 
                '    Or, la propriété MEMO_MARQUEUR de la classe de gestion est vide (car f_Positionne_Donnees_Enregistrement jamais appelée), 
                '		  donc différente du controle memo contenente "Test" > Changement détecté
                '--------------------------------------------------------------------------------------------------------------------------
                Return True
            End If
            If Me.ClasseGestion.Enregistrement.MEMO_MARQUEUR.Trim.Length > 0 AndAlso _
                Me.ClasseGestion.Enregistrement.MEMO_MARQUEUR <> Me.pad_Memo.BoxRtf Then
                Return True
            End If

            ' Contenances des nouvelles données variables
            Dim ctl_Saisie_ZP As ctlSaisieZoneParametrable
            For i = 1 To 10
                ctl_Saisie_ZP = Me.pan_Droite.Controls _
                                ("ctl_Zp_" & i.ToString)
                ' A zone name with no control is skipped.
                If ctl_Saisie_ZP Is Nothing Then Continue For

                ctl_Saisie_ZP.Validate()
                If ctl_Saisie_ZP.ControleChangementDonnee _
                    (Me.ClasseGestion.Enregistrement.DONNEE_PARAM(ctl_Saisie_ZP.Numero_Zone)) Then
                    ' The planning refresh flag is raised only here, so only a change in an extra
                    ' field sets it. An earlier return for a flag, state, date or memo change
                    ' leaves it as it was.
                    Me._blnActualisePlanning = True
                    Return True
                End If
            Next
            Return False
        End If

    End Function

    ''' <summary>
    ''' Copies the screen into the management record. It is called before validation.
    ''' </summary>
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()


        With Me.ClasseGestion.Enregistrement
            'gestion des cases à cocher
            If Me.chk_ActiveMarqueur.Checked Then
                .FLAG_ACTIF = True
                .NUM_ETAT = f_Formulaire_Get_NumEtat()
            Else
                .FLAG_ACTIF = False
                ' An inactive marker is always saved with state 1, whatever radio is selected.
                .NUM_ETAT = 1
            End If


            If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = 3 Then
                ' This must run after NUM_ETAT is set above, because the reception flag is looked
                ' up from the state number.
                Me.f_Positionne_Donnees_Enregistrement_Reception()
            Else
                'Si on a modifié le type de marqueur pour un marqueur simple
                'REINITIALISER 
                .RECEPTION_ELEMENT = 0
                ' Any marker that is not type 3 has its reception fields reset, so stale reception
                ' data is dropped when the type changes.
                .NUM_ALERTE_MARQUEUR = 0
                .SetDATE_RECEPTION_PREVUENull()
                .SetDATE_RECEPTION_EFFECTIVENull()
            End If

            'Gestion des zones variables
            Dim ctlZoneParam As ctlSaisieZoneParametrable
            Dim i As Integer

            For i = 1 To 10

                ctlZoneParam = _
                Me.pan_Droite.Controls("ctl_Zp_" & i.ToString)

                If ctlZoneParam IsNot Nothing Then

                    ctlZoneParam.Validate()
                    If ctlZoneParam.ControleChangementDonnee _
                        (.DONNEE_PARAM(i)) Then
                        ' A field is written only when its control reports a change, and the value
                        ' stored is the control's ToString.
                        .DONNEE_PARAM(i) = ctlZoneParam.ToString
                    End If
                End If
            Next


            'Gestion des données complémentaires
            .MEMO_MARQUEUR() = Me.pad_Memo.BoxRtf()

        End With

    End Sub

#Region "Configuration de la zone Etat Courant"

    Private Sub f_Formulaire_Configurer_Etat()

        Me._Flag_Existe_etat = False
        Me._Hauteur_rad_etat = 0

        'reinitialisation des sytles de l'état courant déjà crées
        Me.pan_table_Etat.RowStyles.Clear()


        'Gestion de l'affichage du libellé si un état est présent
        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple Then
            Me.lin_Etat.Visible = False
        Else
            Me.lin_Etat.Visible = True
            'existence d'au moins 1 état pour ce marqueur
            Me._Flag_Existe_etat = True
            Dim intController As Integer
            ' All five radios and boxes are created, but only states with a non-empty label are
            ' put into the table and counted in the 26 px height.
            For intController = 1 To 5
                Me._tab_rad_Etat(intController - 1) = New System.Windows.Forms.RadioButton
                Me._tab_pic_Etat(intController - 1) = New System.Windows.Forms.PictureBox

                'si la description n'est pas vide
                If Me._oclaConfigMarqueur.Enregistrement.LABEL_ETAT(intController).Length > 0 Then
                    ' Ajout de la case à cocher et du picture box dans la table de mise en page
                    Me.f_Formulaire_Ajouter_rad_Etat(intController)
                    'calcul de la hauteur de la zone des états
                    'gestion de la hauteur de la zone des états
                    Me._Hauteur_rad_etat = Me._Hauteur_rad_etat + 26
                End If
            Next
        End If

    End Sub

    Private Sub f_Formulaire_Ajouter_rad_Etat(ByVal p_NumEtat As Integer)

        Dim intIndex As Integer
        intIndex = p_NumEtat - 1

        With Me._tab_rad_Etat(intIndex)
            'propriétés de la case à cocher
            .Name = "rad_Etat_" & p_NumEtat
            .Text = Me._oclaConfigMarqueur.Enregistrement.LABEL_ETAT(p_NumEtat)
            .Width = 260
            .Height = 16

            ' The Tag carries the state number 1 to 5. The paint and click handlers read it back
            ' with Val.
            .Tag = p_NumEtat
            .Enabled = Me._ModeSaisie <> eModeSaisie.CONSULTATION

            'intialisation du flag de modification check suite  sélection d'état
            AddHandler .CheckedChanged, AddressOf Me.chk_Etat_x_CheckedChanged

        End With

        With Me._tab_pic_Etat(intIndex)
            'propriétés du picture box
            .Name = "pic_Etat_" & p_NumEtat
            .Width = 20
            .Height = 20

            .BackColor = Drawing.Color.White
            .BorderStyle = BorderStyle.FixedSingle
            .TabStop = False
            .Tag = p_NumEtat

            AddHandler .Paint, AddressOf Me.pic_Etat_x_Paint
            AddHandler .Click, AddressOf Me.pic_Etat_x_Click

        End With

        ' Row intIndex follows the state number, with the radio in column 0 and its colour box in
        ' the 26 px column 1.
        pan_table_Etat.Controls.Add(Me._tab_rad_Etat(intIndex), 0, intIndex)
        pan_table_Etat.Controls.Add(Me._tab_pic_Etat(intIndex), 1, intIndex)


    End Sub

    ''' <summary>
    ''' Returns 1 for type 1 and also when no radio is checked. Otherwise it returns the checked
    ''' slot + 1. The radios share pan_table_Etat, so at most one can be checked.
    ''' </summary>
    Private Function f_Formulaire_Get_NumEtat() As Integer

        Dim intNumEtat As Integer

        ' Si un seul état alors retourne le NumEtat du seul état
        If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple Then
            Return 1
        End If

        For intNumEtat = 0 To 4
            If Me._tab_rad_Etat(intNumEtat).Checked Then
                Return intNumEtat + 1
            End If
        Next

        Return 1

    End Function

#End Region


#Region "Configuration de la zone Zones Paramétrables"

    ''' <summary>
    ''' Labelled fields are packed from Top 30 downward in steps of 26, and unlabelled ones are
    ''' hidden and leave no gap. Example: with only fields 1 and 4 labelled, they sit at 30 and 56,
    ''' and the panel becomes 82 high.
    ''' </summary>
    Private Sub f_Formulaire_Configurer_Zones_Parametrables()

        Me._Flag_Existe_Zones_Parametrables = False
        Me._Hauteur_Zones_Parametrables = 30


        Dim intController As Integer
        For intController = 1 To 10

            ' A DBNull label gives an empty string from ToString, so a null label hides that field
            ' the same way an empty one does.
            If Me._oclaConfigMarqueur.Enregistrement.Item("LABEL_PARAM_" & intController.ToString).ToString.Trim.Length > 0 Then
                Me.f_Ajouter_Zone_Parametrable _
                    (intController, Me._Hauteur_Zones_Parametrables, _
                    Me._oclaConfigMarqueur.Enregistrement.Item("LABEL_PARAM_" & intController.ToString), _
                    Me._oclaConfigMarqueur.Enregistrement.Item("TYPE_PARAM_" & intController.ToString))
                Me._Flag_Existe_Zones_Parametrables = True
                'gestion de la hauteur en cours
                Me._Hauteur_Zones_Parametrables = Me._Hauteur_Zones_Parametrables + 26
            Else
                Me.f_Masquer_Zone_Parametrable(intController)
            End If
        Next intController

        Me.pan_Droite.Height = Me._Hauteur_Zones_Parametrables

    End Sub

    Private Sub f_Ajouter_Zone_Parametrable _
        (ByVal p_intNumParam As Integer, ByVal p_intPosition As Integer, _
        ByVal p_strLabelParam As String, ByVal p_intTypeParam As Integer)

        Dim ctlZoneParam As ctlSaisieZoneParametrable
        ctlZoneParam = _
            Me.pan_Droite.Controls("ctl_Zp_" & p_intNumParam.ToString)

        If ctlZoneParam Is Nothing Then Exit Sub

        ctlZoneParam.Type = p_intTypeParam
        ctlZoneParam.Top = p_intPosition
        ctlZoneParam.Numero_Zone = p_intNumParam
        ctlZoneParam.Label = p_strLabelParam
        ctlZoneParam.PositionGauche = 246
        ctlZoneParam.Texte_Longueur_Champ = Me._oBag.Local.GetText(ID_RES, "_#3311", "La valeur dépasse la capacité de stockage du champ de donnée.%/Vous ne pouvez pas enregistrer cette valeur")


    End Sub

    Private Sub f_Masquer_Zone_Parametrable(ByVal p_intNumParam As Integer)

        Dim ctlZoneParam As ctlSaisieZoneParametrable
        ctlZoneParam = _
            Me.pan_Droite.Controls("ctl_Zp_" & p_intNumParam.ToString)

        If ctlZoneParam Is Nothing Then Exit Sub

        ctlZoneParam.Visible = False

    End Sub

    Private Sub f_Formulaire_Verrouiller_Zones_Parametrables()

        Dim intController As Integer
        Dim ctlZoneParam As ctlSaisieZoneParametrable

        For intController = 1 To 10

            ctlZoneParam = _
                Me.pan_Droite.Controls("ctl_Zp_" & intController.ToString)

            If ctlZoneParam Is Nothing Then Continue For

            ctlZoneParam.LectureSeule = True

        Next
    End Sub

#End Region

    ''' <summary>
    ''' RECEPTION_ELEMENT is taken from the configuration for the state now in NUM_ETAT.
    ''' </summary>
    Private Sub f_Positionne_Donnees_Enregistrement_Reception()

        Dim shtValeur As Short = 0


        With Me.ClasseGestion.Enregistrement

            '#idéoReception 
            ' Récuparation de la valeur contenue dans e.r.e.
            ' puis modification eventuelle.
            shtValeur = Me._oclaConfigMarqueur.Enregistrement.RECEPTION_ELEMENT_ETAT(.NUM_ETAT)
            If .RECEPTION_ELEMENT <> shtValeur Then
                .RECEPTION_ELEMENT = shtValeur
            End If

            'RECEPTION PREVUE
            If Me.dat_Reception_prevue.IsNullDate Then
                'la date est nulle ==> remettre à nulle la date de réception prévue de la classe si elle n'est pas à nulle 
                If Not .IsDATE_RECEPTION_PREVUENull Then
                    .SetDATE_RECEPTION_PREVUENull()
                End If
            Else
                If .IsDATE_RECEPTION_PREVUENull OrElse (.DATE_RECEPTION_PREVUE <> Me.dat_Reception_prevue.BoxDate) Then
                    .DATE_RECEPTION_PREVUE = Me.dat_Reception_prevue.BoxDate
                End If
            End If
            
            'RECEPTION EFFECTIVE
            If .RECEPTION_ELEMENT = 0 OrElse Me.dat_Reception_effective.IsNullDate Then
                '   RECEPTION_EFFECTIVE = NullDate: le marqueur n'est pas considéré récepetionné

                .SetDATE_RECEPTION_EFFECTIVENull()
            Else
                .DATE_RECEPTION_EFFECTIVE = Me.dat_Reception_effective.BoxDate
            End If

        End With

    End Sub

#End Region
    ''' <summary>
    ''' Shows the management object's messages owned by this form and passes back the button chosen.
    ''' </summary>
    Private Sub _oclaGestion_Message _
        (ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oClassGestion.Message
        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut)
    End Sub

    Private Sub _oclaGestion_Message_Court _
        (ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oClassGestion.Message_Court
        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
    End Sub

    ''' <summary>
    ''' Gated by _FormulaireCharge so values set while loading have no side effects.
    ''' </summary>
    Private Sub chk_ActiveMarqueur_CheckedChanged _
            (ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles chk_ActiveMarqueur.CheckedChanged
        If Me._FormulaireCharge Then
            Me.Action_Activer_Marqueur()
            Me.Action_Changer_Etat()
        End If
    End Sub

    Private Sub chk_Etat_x_CheckedChanged _
        (ByVal sender As Object, ByVal e As System.EventArgs)

        If Me._FormulaireCharge Then
            Me.Action_Changer_Etat()
        End If
    End Sub

    'Ajoute n minutes à la date de Reception Prevue
    'lorsque son heure est à zéro
    Private Sub dat_Reception_prevue_DateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_Reception_prevue.DateChanged

        'Condition ajoutée pour prendre en compte uniquement les changements
        'faits par l'utilisateur en mode saisie 
        If Me._FormulaireCharge AndAlso Me._Flag_Initialiser_Heure_Reception_Prevue Then

            ' Only a time of exactly midnight is shifted. With a setting of 480, 00:00 becomes
            ' 08:00 on the same day, and the flag stops it from happening twice.
            If Me.dat_Reception_prevue.BoxDate.Hour = 0 Then

                ' CInt throws if the registry value is not numeric.
                Dim intNbMinute As Integer = CInt(Me._oPlanning.SysRegistre.Get_Valeur_Registre _
                    (eChapitreSysRegistre.SoftRegistre, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.GestionMarqueur_NbMinuteDureeReceptionElement))
                Me.dat_Reception_prevue.BoxDate = Me.dat_Reception_prevue.BoxDate.AddMinutes(intNbMinute)
                Me._Flag_Initialiser_Heure_Reception_Prevue = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The late or waiting status is recomputed once the user leaves the planned date.
    ''' </summary>
    Private Sub dat_Reception_prevue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_Reception_prevue.Validated
        'si la reception est prevue a une date inferieure a la date du jour, 
        'elle est en retard, ceci est signalé à l'utilisateur

        'Condition udtilisée pour prendre en compte uniquement les changements
        'faits par l'utilisateur en mode saisie
        If Me._FormulaireCharge Then
            Me.Action_Changer_Etat()
        End If
    End Sub

    ''' <summary>
    ''' paints the box of state N with the colour and pattern of that state
    ''' </summary>
    ''' <param name="sender">picture box of state number N</param>
    Private Sub pic_Etat_x_Paint _
        (ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim br_champ As Brush
        Dim oCoul As claCouleur
        Dim intNumEtat As Integer
        ' The Tag holds the state number set in f_Formulaire_Ajouter_rad_Etat.
        intNumEtat = Val(sender.tag)
        oCoul = New claCouleur _
            (Me._oclaConfigMarqueur.Enregistrement.COULEUR_ETAT(intNumEtat))
        br_champ = oCoul.GetBrush(Me._oclaConfigMarqueur.Enregistrement.MOTIF_ETAT(intNumEtat))

        'rempli de la couleur de l'état
        e.Graphics.FillRectangle(br_champ, _
            Me.pic_Etat.ClientRectangle)

        br_champ = Nothing

    End Sub

    ''' <summary>
    ''' event raise by a "click" to the box switching the master state without rad box
    ''' </summary>
    Private Sub pic_Etat_x_Click _
        (ByVal sender As System.Object, _
         ByVal e As System.EventArgs)

        Dim intIndex As Integer

        ' A click on a colour box acts like selecting its radio, except in consultation mode or
        ' before loading ends.
        If Me._ModeSaisie = eModeSaisie.CONSULTATION _
        OrElse Not Me._FormulaireCharge Then
            Exit Sub
        End If

        ' The Tag is the state number, so subtracting 1 gives the array slot.
        intIndex = Val(sender.tag) - 1
        Me._tab_rad_Etat(intIndex).Checked = True
        Me.Action_Changer_Etat()
    End Sub

    ''' <summary>
    ''' Inactive: the configured inactive colour, or the header background so the box blends in.
    ''' Active: the simple colour for type 1, otherwise the colour and pattern of the selected
    ''' state.
    ''' </summary>
    Private Sub pic_Etat_Paint _
            (ByVal sender As Object, _
             ByVal e As System.Windows.Forms.PaintEventArgs) _
             Handles pic_Etat.Paint

        Dim brSurface As System.Drawing.Brush
        If Not chk_ActiveMarqueur.Checked Then

            If Me._oclaConfigMarqueur.Enregistrement.FLAG_INACTIF_VISIBLE Then
                brSurface = New System.Drawing.SolidBrush _
                (Drawing.Color.FromArgb _
                (Me._oclaConfigMarqueur.Enregistrement.COULEUR_INACTIF))
            Else
                brSurface = New System.Drawing.SolidBrush(Me.pan_Haut.BackColor)

            End If
        Else
            Dim oCoul As claCouleur

            If Me._oclaConfigMarqueur.Enregistrement.TYPE_MARQUEUR = eTypeMarqueur.marqueur_simple Then
                oCoul = New claCouleur _
                    (Me._oclaConfigMarqueur.Enregistrement.COULEUR_SIMPLE)
                brSurface = oCoul.GetBrush(Me._oclaConfigMarqueur.Enregistrement.MOTIF_SIMPLE)
            Else

                Dim intNumEtat As Integer
                intNumEtat = f_Formulaire_Get_NumEtat()
                oCoul = New claCouleur _
                    (Me._oclaConfigMarqueur.Enregistrement.COULEUR_ETAT(intNumEtat))

                brSurface = oCoul.GetBrush(Me._oclaConfigMarqueur.Enregistrement.MOTIF_ETAT(intNumEtat))
            End If
        End If


        e.Graphics.FillRectangle(brSurface, _
        Me.pic_Etat.ClientRectangle)

        If Not chk_ActiveMarqueur.Checked Then brSurface.Dispose()
        brSurface = Nothing
    End Sub

    ''' <summary>
    ''' Drops the references to the management and configuration objects when the form closes.
    ''' </summary>
    Private Sub frmDetailMarqueur_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If Me._oClassGestion IsNot Nothing Then
            Me._oClassGestion = Nothing
        End If

        If Me._oclaConfigMarqueur IsNot Nothing Then
            Me._oclaConfigMarqueur = Nothing
        End If

        If Me._oAppGestionTache IsNot Nothing Then
            Me._oAppGestionTache = Nothing
        End If

    End Sub
End Class
