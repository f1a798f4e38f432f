' Shows and edits the configuration of one planning entity, identified by its number from 1 to 10:
' its name, identifier, designation, ten configurable zones, links to other entities and an
' automatic-colour flag. Controle_Charger fills the controls from the record held by a
' claAppGestionConfigEntite object. Controle_Valider and Controle_Sauvegarder write the controls
' back, or delete the record when the entity is inactive. Shift buttons, the active box and the
' link boxes raise events so the containing screen can keep the other entity panels consistent.
' The _blnCheckModification flag stops handlers from raising events again while this class changes
' check boxes itself.
Imports DirectPlanning.AppLayer
Public Class ctlConfigEntite
    Inherits DirectPlanning.WinLayer.ctlConfigBase

    ''' <summary>
    ''' Raised when the name is validated with a new value, carrying the entered name or the default
    ''' "not configured" label when the name is blank.
    ''' </summary>
    Public Event ChangeNom(ByVal p_Num_Entite As Integer, ByVal p_Nom As String)
    ''' <summary>
    ''' Raised after the active box changes and any removal confirmation has been accepted.
    ''' </summary>
    Public Event Active(ByVal p_Num_Entite As Integer, ByVal p_blnActif As Boolean)
    ''' <summary>
    ''' Raised by the shift buttons with this entity's number and the neighbouring number, one
    ''' higher or one lower.
    ''' </summary>
    Public Event Decalage(ByVal p_Num_Entite_Source As Integer, ByVal p_Num_Entite_Dest As Integer)
    ''' <summary>
    ''' Raised when a link box is clicked; e is passed by reference so a listener can set Cancel to
    ''' undo the click.
    ''' </summary>
    Public Event Check(ByVal p_Num_Entite As Integer, ByVal p_Num_Entite_Liaison As Integer, ByVal p_blnCheck As Boolean, ByRef e As EventConfigConfirmation)

    ''' <summary>
    ''' Entity number, 1 to _MAXENTITE; used for record loading, localized labels and the registry
    ''' index.
    ''' </summary>
    Private _intNumero As Integer
    ''' <summary>
    ''' Re-entrancy guard: while True, the check-box handlers exit at once, so changes made in code
    ''' raise no Check or Active event.
    ''' </summary>
    Private _blnCheckModification As Boolean
    ''' <summary>
    ''' Used both as the number of entities and as the number of configurable zones (Zp_1 to Zp_10).
    ''' </summary>
    Const _MAXENTITE As Integer = 10
    Private _oPlanning As ClaAppPlanning

    ''' <summary>
    ''' Created lazily by the load, validate and save methods; its Message events are shown through
    ''' the containing form.
    ''' </summary>
    Private WithEvents _oclaGestionEntite As claAppGestionConfigEntite
    Private _rowConfigEntite As dsConfigEntite0.CONFIG_ENTITERow
    ''' <summary>
    ''' Last name seen, trimmed and in upper case, compared by f_Controle_Nom_Modifier to detect a
    ''' real change.
    ''' </summary>
    Private _strNomCourant As String
    ''' <summary>
    ''' Number the entity had when loaded; differs from _intNumero after a shift, which makes
    ''' Controle_Sauvegarder reload the record under the new number.
    ''' </summary>
    Private _intNumEntiteOrigine As Integer
    Public Sub New(ByRef p_oBag As claBag, ByVal p_intNumero As Integer)
        MyBase.New(p_oBag)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        _intNumero = p_intNumero
        _strNomCourant = String.Empty

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    ''' <summary>
    ''' Setting the number keeps a loaded record's NUM_ENTITE in step, then refreshes the labels and
    ''' the enabled state of the controls for the new position.
    ''' </summary>
    Public Property Numero() As Integer
        Get
            Return _intNumero
        End Get
        Set(ByVal value As Integer)
            _intNumero = value
            If _oclaGestionEntite IsNot Nothing Then
                If _oclaGestionEntite.EstCharger Then
                    _oclaGestionEntite.Enregistrement.NUM_ENTITE = _intNumero
                End If
            End If
            Controle_Localiser()
            f_Active_Controle()
        End Set
    End Property
    Public ReadOnly Property EstActive() As Boolean
        Get
            Return chk_Actif.Checked
        End Get
    End Property
    Public Property DecalerDroite() As Boolean
        Get
            Return btn_DecalerDroite.Enabled
        End Get
        Set(ByVal value As Boolean)
            btn_DecalerDroite.Enabled = value

        End Set
    End Property
    Public Property DecalerGauche() As Boolean
        Get
            Return btn_DecalerGauche.Enabled
        End Get
        Set(ByVal value As Boolean)
            btn_DecalerGauche.Enabled = value

        End Set
    End Property
    ''' <summary>
    ''' Falls back to the localized "not configured" label with the entity number when the name box
    ''' is blank or whitespace.
    ''' </summary>
    Public ReadOnly Property Nom() As String
        Get
            If txt_Nom.BoxText.Trim.Length = 0 Then
                Return Bag.Local.GetText(My.Resources.ID_RES, "_#1191", "Entite %1 non configurée", _intNumero)
            Else
                Return txt_Nom.BoxText
            End If
        End Get
    End Property
    Public ReadOnly Property Numero_Origine() As Integer
        Get
            Return _intNumEntiteOrigine
        End Get
    End Property
    ''' <summary>
    ''' False when no management object exists yet, so callers need not test for Nothing.
    ''' </summary>
    Public ReadOnly Property EstChargee() As Boolean
        Get
            If _oclaGestionEntite IsNot Nothing Then
                Return _oclaGestionEntite.EstCharger
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property ClasseGestion() As claAppGestionConfigEntite
        Get
            Return _oclaGestionEntite
        End Get
    End Property
    ''' <summary>
    ''' Sets the localization code and the title with the entity number, then initializes the ten
    ''' configurable zones with the shared Bag.
    ''' </summary>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()

        _strCode_Localisation = "_#1533"
        _strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#2911", "Configuration de l'entité %1", _intNumero)
        Controle_Initialiser_Zones_Parametrables()

    End Sub
    ''' <summary>
    ''' Every zone label uses the same resource key; each zone's own Numero_Zone fills the %1
    ''' argument.
    ''' </summary>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        chk_Actif.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1192", "Activer l'entité %1 et la nommer", _intNumero)
        lbl_Decaler.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1193", "Décaler l'entité entière vers l'entité suivante")
        lin_Liaison.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1568", "Liaisons")
        chk_Couleur_Auto.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2912", "Attribuer automatiquement une couleur à chaque création de cette entité")
        txt_Identifiant.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#2913", "Identifiant unique")
        txt_Designation.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#0273", "Désignation")
        lin_Entite.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#2914", "Propriété de l'entité")
        Zp_1.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_1.Numero_Zone)
        Zp_2.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_2.Numero_Zone)
        Zp_3.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_3.Numero_Zone)
        Zp_4.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_4.Numero_Zone)
        Zp_5.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_5.Numero_Zone)
        Zp_6.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_6.Numero_Zone)
        Zp_7.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_7.Numero_Zone)
        Zp_8.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_8.Numero_Zone)
        Zp_9.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_9.Numero_Zone)
        Zp_10.LabelNomZone = Bag.Local.GetText(My.Resources.ID_RES, "_#1194", "Zone configurable %1", Zp_10.Numero_Zone)

    End Sub
    ''' <summary>
    ''' Returns True when the record is valid or was deleted. When the entity is active, a missing
    ''' record is added, the controls are copied into it and it is validated. When inactive, any
    ''' existing record is deleted.
    ''' </summary>
    Public Overrides Function Controle_Valider(ByRef p_oPlanning As ClaAppPlanning) As Boolean
        Dim p_blnFind As Boolean
        Dim p_blnCharge As Boolean
        Dim p_intBoucle As Integer
        Dim p_intParam As Integer
        If chk_Actif.Checked Then
            If _oclaGestionEntite Is Nothing Then

                ' First validation without a prior load: tries to load the existing record for
                ' this number; if none exists, EstCharger stays False and Ajouter below creates
                ' one.
                _oclaGestionEntite = New claAppGestionConfigEntite(Bag, p_oPlanning)
                _oclaGestionEntite.Charger(_intNumero)

            End If
            If _oclaGestionEntite.EstCharger = False Then
                If _oclaGestionEntite.Ajouter(_intNumero) = False Then
                    Return False
                End If
                ' Remembers that the record was created here, so it can be discarded if validation
                ' fails.
                p_blnCharge = True
            End If
            _oclaGestionEntite.Numero_Origine = _intNumEntiteOrigine
            _oclaGestionEntite.Enregistrement.LABEL_COD_ENTITE = txt_Identifiant.BoxText
            _oclaGestionEntite.Enregistrement.LABEL_ENTITE = txt_Nom.BoxText
            _oclaGestionEntite.Enregistrement.LABEL_LIB_ENTITE = txt_Designation.BoxText
            ' A zone that moves from empty to filled, or from filled to empty, compared with the
            ' stored label, triggers Reset_Colonne_Registre before the new labels are written.
            For p_intBoucle = 1 To _MAXENTITE
                If _oclaGestionEntite.Enregistrement.Item("LABEL_PARAM_" & p_intBoucle).Trim.Length = 0 AndAlso CType(Me.Controls.Item("Zp_" & p_intBoucle), DirectPlanning.WinLayer.ctlZoneParametrable).Text.Trim.Length > 0 Then
                    _oclaGestionEntite.Reset_Colonne_Registre()
                ElseIf _oclaGestionEntite.Enregistrement.Item("LABEL_PARAM_" & p_intBoucle).Trim.Length > 0 AndAlso CType(Me.Controls.Item("Zp_" & p_intBoucle), DirectPlanning.WinLayer.ctlZoneParametrable).Text.Trim.Length = 0 Then
                    _oclaGestionEntite.Reset_Colonne_Registre()
                End If
            Next p_intBoucle
            ' Copies each zone's text and type into the indexed LABEL_PARAM and TYPE_PARAM slots,
            ' 1 to 10.
            For p_intParam = 1 To _MAXENTITE
                _oclaGestionEntite.Enregistrement.LABEL_PARAM(p_intParam) = CType(Me.Controls.Item("ZP_" & p_intParam), DirectPlanning.WinLayer.ctlZoneParametrable).Text
                _oclaGestionEntite.Enregistrement.TYPE_PARAM(p_intParam) = CType(Me.Controls.Item("ZP_" & p_intParam), DirectPlanning.WinLayer.ctlZoneParametrable).TypeDeZone
            Next p_intParam
            p_blnFind = _oclaGestionEntite.Valider()
            If Not p_blnFind Then
                ' A record added by this call is unloaded when invalid, so no incomplete record is
                ' left behind.
                If p_blnCharge Then _oclaGestionEntite.Decharger()
            Else
                _oclaGestionEntite.Enregistrer()
            End If
        Else
            ' Inactive and nothing loaded: a fresh management object checks whether a stored
            ' record exists for this number. If so, it is deleted and the object released; if not,
            ' there is nothing to remove.
            If _oclaGestionEntite Is Nothing OrElse Not _oclaGestionEntite.EstCharger Then
                _oclaGestionEntite = New claAppGestionConfigEntite(Bag, p_oPlanning)
                If _oclaGestionEntite.Charger(_intNumero) Then
                    _oclaGestionEntite.Supprimer()
                    _oclaGestionEntite.Decharger()
                    _oclaGestionEntite = Nothing
                    p_blnFind = True
                Else
                    _oclaGestionEntite.Decharger()
                    Return True
                End If
            Else
                ' Inactive with a loaded record: delete it, then unload; the object is kept,
                ' unlike the branch above.
                If _oclaGestionEntite.EstCharger Then
                    _oclaGestionEntite.Supprimer()
                End If
                _oclaGestionEntite.Decharger()
                p_blnFind = True
            End If
        End If
        Return p_blnFind

    End Function

    ''' <summary>
    ''' Saves the entity. A blank name or an unchecked active box deletes the record. Otherwise the
    ''' record is loaded or created, realigned with the current number after a shift, checked for
    ''' uniqueness, filled from the controls and saved, together with the colour flag in the
    ''' registry.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef p_oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(p_oPlanning)
        Dim p_blnModif As Boolean
        Dim p_TransRow As dsConfigEntite0.CONFIG_ENTITERow
        ' Declared but not read in this method.
        Dim p_TabCouleur_Auto() As Boolean = CType(Array.CreateInstance(GetType(Boolean), 0), Boolean())
        Dim p_Couleur_Auto() As Boolean
        If _oclaGestionEntite Is Nothing Then
            ' No object yet: an active, named entity gets a new record. Otherwise any stored
            ' record for this number is deleted and the method returns early.
            If txt_Nom.BoxText.Trim.Length > 0 And chk_Actif.Checked Then
                _oclaGestionEntite = New claAppGestionConfigEntite(Bag, p_oPlanning)
                _oclaGestionEntite.Ajouter(_intNumero)
            Else
                _oclaGestionEntite = New claAppGestionConfigEntite(Bag, p_oPlanning)
                If _oclaGestionEntite.Charger(_intNumero) Then
                    _oclaGestionEntite.Supprimer()
                    _oclaGestionEntite.Decharger()
                End If
                Return True
            End If
        Else
            ' A blank name also counts as inactive, so saving deletes the record even when the
            ' active box is checked.
            If txt_Nom.BoxText.Trim.Length = 0 Or chk_Actif.Checked = False Then
                'Supprimer l'entite
                If _oclaGestionEntite.EstCharger Then
                    If _oclaGestionEntite.Supprimer Then Return True
                    Return False
                Else
                    If _oclaGestionEntite.Charger(_intNumero) Then
                        If _oclaGestionEntite.Supprimer Then Return True
                        Return False
                    End If
                    Return True
                End If
            Else
                ' Active but not loaded: a stored record for this number is first deleted, then a
                ' new one is added, so the saved row is built from the controls alone.
                If _oclaGestionEntite.EstCharger = False Then
                    If _oclaGestionEntite.Charger(_intNumero) Then
                        If _oclaGestionEntite.Supprimer = False Then Return False
                    End If
                    _oclaGestionEntite.Ajouter(_intNumero)
                End If
            End If
        End If
        _oclaGestionEntite.Numero_Origine = _intNumEntiteOrigine
        ' The record is kept as is when the number has not changed, or when it was just created
        ' without an origin. For example, an entity loaded as 3 and shifted to 4 has origin 3 and
        ' number 4, so its record is unloaded and reloaded (or added) under number 4.
        If (_oclaGestionEntite.Numero_Origine = _intNumero) Or (_oclaGestionEntite.EstNouveau And _oclaGestionEntite.Numero_Origine = 0) Then
            'Ne pas décharger si on vient jsute de créer la ligne.
        Else
            _oclaGestionEntite.Decharger(True)
            If _oclaGestionEntite.Charger(_intNumero) = False Then
                _oclaGestionEntite.Ajouter(_intNumero)
            End If
            _oclaGestionEntite.Numero_Origine = _intNumEntiteOrigine
        End If
        ' When the name, identifier or designation collides with another entity, a newly created
        ' record is discarded and the save fails; an existing record stays loaded.
        If _oclaGestionEntite.Controle_Unicite(_intNumero, txt_Nom.BoxText.Trim, txt_Identifiant.BoxText.Trim, txt_Designation.BoxText.Trim) = False Then
            If _oclaGestionEntite.EstNouveau Then
                _oclaGestionEntite.Decharger()
            End If
            Return False
        End If
        p_TransRow = _oclaGestionEntite.Enregistrement
        ' Forces the record number to the current position, which matters after a shift.
        If p_TransRow IsNot Nothing Then p_TransRow.NUM_ENTITE = _intNumero
        If p_TransRow Is Nothing Then
        ElseIf chk_Actif.Checked = False Then
        Else
            p_TransRow.LABEL_COD_ENTITE = txt_Identifiant.BoxText
            p_TransRow.LABEL_ENTITE = txt_Nom.BoxText
            p_TransRow.LABEL_LIB_ENTITE = txt_Designation.BoxText

            p_TransRow.LABEL_PARAM_1 = Zp_1.Text
            p_TransRow.LABEL_PARAM_2 = Zp_2.Text
            p_TransRow.LABEL_PARAM_3 = Zp_3.Text
            p_TransRow.LABEL_PARAM_4 = Zp_4.Text
            p_TransRow.LABEL_PARAM_5 = Zp_5.Text
            p_TransRow.LABEL_PARAM_6 = Zp_6.Text
            p_TransRow.LABEL_PARAM_7 = Zp_7.Text
            p_TransRow.LABEL_PARAM_8 = Zp_8.Text
            p_TransRow.LABEL_PARAM_9 = Zp_9.Text
            p_TransRow.LABEL_PARAM_10 = Zp_10.Text
            ' Types are written only after Valider succeeds, and each stored type is compared with
            ' the zone's type before it is overwritten.
            If _oclaGestionEntite.Valider Then

                ' For an existing record whose zone type changed, Convertit_ZoneParametrable
                ' receives the old stored type, so it must run before TYPE_PARAM is replaced. New
                ' records have no data to convert.
                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_1 <> Zp_1.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(1, p_TransRow.TYPE_PARAM_1, Zp_1)
                End If
                p_TransRow.TYPE_PARAM_1 = Zp_1.TypeDeZone

                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_2 <> Zp_2.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(2, p_TransRow.TYPE_PARAM_2, Zp_2)
                End If
                p_TransRow.TYPE_PARAM_2 = Zp_2.TypeDeZone

                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_3 <> Zp_3.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(3, p_TransRow.TYPE_PARAM_3, Zp_3)
                End If
                p_TransRow.TYPE_PARAM_3 = Zp_3.TypeDeZone


                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_4 <> Zp_4.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(4, p_TransRow.TYPE_PARAM_4, Zp_4)
                End If
                p_TransRow.TYPE_PARAM_4 = Zp_4.TypeDeZone

                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_5 <> Zp_5.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(5, p_TransRow.TYPE_PARAM_5, Zp_5)
                End If
                p_TransRow.TYPE_PARAM_5 = Zp_5.TypeDeZone

                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_6 <> Zp_6.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(6, p_TransRow.TYPE_PARAM_6, Zp_6)
                End If
                p_TransRow.TYPE_PARAM_6 = Zp_6.TypeDeZone

                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_7 <> Zp_7.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(7, p_TransRow.TYPE_PARAM_7, Zp_7)
                End If
                p_TransRow.TYPE_PARAM_7 = Zp_7.TypeDeZone
                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_8 <> Zp_8.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(8, p_TransRow.TYPE_PARAM_8, Zp_8)
                End If
                p_TransRow.TYPE_PARAM_8 = Zp_8.TypeDeZone
                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_9 <> Zp_9.TypeDeZone Then
                    _oclaGestionEntite.Convertit_ZoneParametrable(9, p_TransRow.TYPE_PARAM_9, Zp_9)
                End If
                p_TransRow.TYPE_PARAM_9 = Zp_9.TypeDeZone
                If _oclaGestionEntite.EstNouveau = False AndAlso p_TransRow.TYPE_PARAM_10 <> Zp_10.TypeDeZone Then
                    ' _MAXENTITE equals 10 here, the zone number of Zp_10.
                    _oclaGestionEntite.Convertit_ZoneParametrable(_MAXENTITE, p_TransRow.TYPE_PARAM_10, Zp_10)
                End If
                p_TransRow.TYPE_PARAM_10 = Zp_10.TypeDeZone
                ' Only nine link flags exist: an entity can be linked to entities 1 to 9.
                p_TransRow.FLAG_LIAISON_ENTITE_1 = chk_Liaison_1.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_2 = chk_Liaison_2.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_3 = chk_Liaison_3.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_4 = chk_Liaison_4.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_5 = chk_Liaison_5.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_6 = chk_Liaison_6.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_7 = chk_Liaison_7.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_8 = chk_Liaison_8.Checked
                p_TransRow.FLAG_LIAISON_ENTITE_9 = chk_Liaison_9.Checked
                If _oclaGestionEntite.Enregistrer Then
                    ' The colour flags form one Boolean array in the registry, one slot per entity
                    ' at index number minus 1. A shorter array is grown with ReDim Preserve to 11
                    ' slots; for example, entity 3 with a stored array of 3 values writes index 2
                    ' after the resize.
                    p_Couleur_Auto = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.REGISTRE_CONFIGURATION, eSousChapitreSysRegistre_General.CONFIGURATION_AFFICHAGE, eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE), Boolean())
                    If p_Couleur_Auto.Length < _MAXENTITE Then ReDim Preserve p_Couleur_Auto(_MAXENTITE)
                    ' The flag is written only when the array has more slots than the entity
                    ' number.
                    If p_Couleur_Auto.Length > _intNumero Then p_Couleur_Auto(_intNumero - 1) = chk_Couleur_Auto.Checked
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.REGISTRE_CONFIGURATION, eSousChapitreSysRegistre_General.CONFIGURATION_AFFICHAGE, eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE, p_Couleur_Auto)
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Creates a fresh management object, loads the record for the current number and copies every
    ''' column into the controls. Returns False, without refreshing enablement, when the load fails.
    ''' A loaded record with no row leaves the controls unchanged.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef p_oPlanning As ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(p_oPlanning)
        _oPlanning = p_oPlanning
        _oclaGestionEntite = New claAppGestionConfigEntite(Bag, _oPlanning)

        Dim p_Couleur_Auto() As Boolean
        ' A new object that reports itself as new is unloaded first, so Charger starts from a
        ' clean state.
        If _oclaGestionEntite.EstNouveau Then
            _oclaGestionEntite.Decharger()
        End If
        If _oclaGestionEntite.Charger(_intNumero) = False Then
            Return False
        Else
            _rowConfigEntite = _oclaGestionEntite.Enregistrement
            If _rowConfigEntite Is Nothing Then
            Else
                ' The active box is derived from the stored name: a blank name means inactive.
                chk_Actif.Checked = (_rowConfigEntite.LABEL_ENTITE.Trim.Length > 0)

                txt_Identifiant.BoxText = _rowConfigEntite.LABEL_COD_ENTITE
                txt_Designation.BoxText = _rowConfigEntite.LABEL_LIB_ENTITE
                txt_Nom.BoxText = _rowConfigEntite.LABEL_ENTITE
                ' Stored trimmed and in upper case so that the first Validated of an unchanged name
                ' does not regenerate the identifier and designation.
                _strNomCourant = _rowConfigEntite.LABEL_ENTITE.Trim.ToUpper
                Zp_1.Text = _rowConfigEntite.LABEL_PARAM_1
                ' Valeur_Initiale keeps the loaded label in each zone alongside its editable text.
                Zp_1.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_1
                Zp_2.Text = _rowConfigEntite.LABEL_PARAM_2
                Zp_2.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_2

                Zp_3.Text = _rowConfigEntite.LABEL_PARAM_3
                Zp_3.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_3
                Zp_4.Text = _rowConfigEntite.LABEL_PARAM_4
                Zp_4.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_4
                Zp_5.Text = _rowConfigEntite.LABEL_PARAM_5
                Zp_5.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_5
                Zp_6.Text = _rowConfigEntite.LABEL_PARAM_6
                Zp_6.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_6
                Zp_7.Text = _rowConfigEntite.LABEL_PARAM_7
                Zp_7.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_7
                Zp_8.Text = _rowConfigEntite.LABEL_PARAM_8
                Zp_8.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_8
                Zp_9.Text = _rowConfigEntite.LABEL_PARAM_9
                Zp_9.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_9
                Zp_10.Text = _rowConfigEntite.LABEL_PARAM_10
                Zp_10.Valeur_Initiale = _rowConfigEntite.LABEL_PARAM_10
                Zp_1.TypeDeZone = _rowConfigEntite.TYPE_PARAM_1
                Zp_2.TypeDeZone = _rowConfigEntite.TYPE_PARAM_2
                Zp_3.TypeDeZone = _rowConfigEntite.TYPE_PARAM_3
                Zp_4.TypeDeZone = _rowConfigEntite.TYPE_PARAM_4
                Zp_5.TypeDeZone = _rowConfigEntite.TYPE_PARAM_5
                Zp_6.TypeDeZone = _rowConfigEntite.TYPE_PARAM_6
                Zp_7.TypeDeZone = _rowConfigEntite.TYPE_PARAM_7
                Zp_8.TypeDeZone = _rowConfigEntite.TYPE_PARAM_8
                Zp_9.TypeDeZone = _rowConfigEntite.TYPE_PARAM_9
                Zp_10.TypeDeZone = _rowConfigEntite.TYPE_PARAM_10


                chk_Liaison_1.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_1
                chk_Liaison_2.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_2
                chk_Liaison_3.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_3
                chk_Liaison_4.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_4
                chk_Liaison_5.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_5
                chk_Liaison_6.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_6
                chk_Liaison_7.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_7
                chk_Liaison_8.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_8
                chk_Liaison_9.Checked = _rowConfigEntite.FLAG_LIAISON_ENTITE_9
                p_Couleur_Auto = CType(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.REGISTRE_CONFIGURATION, eSousChapitreSysRegistre_General.CONFIGURATION_AFFICHAGE, eCleSysRegistre_AttibutionCouleur.COULEUR_AUTOMATIQUE), Boolean())
                ' A missing or short colour array is replaced by 11 False values, so entities
                ' without a stored flag show the box unchecked.
                If p_Couleur_Auto.Length < _MAXENTITE Then p_Couleur_Auto = New Boolean(_MAXENTITE) {}
                If p_Couleur_Auto.Length > _intNumero Then chk_Couleur_Auto.Checked = p_Couleur_Auto(_intNumero - 1)
                _intNumEntiteOrigine = _intNumero 'Sauvegarde du numéro d'entite pour le contrôle de gestion des changements de rang de l'entité.

            End If
        End If
        f_Active_Controle()
        Return True


    End Function

    ''' <summary>
    ''' Each zone must be given the Bag before localization reads its Numero_Zone.
    ''' </summary>
    Public Sub Controle_Initialiser_Zones_Parametrables()
        Zp_1.Controle_Initialiser(Bag)
        Zp_2.Controle_Initialiser(Bag)
        Zp_3.Controle_Initialiser(Bag)
        Zp_4.Controle_Initialiser(Bag)
        Zp_5.Controle_Initialiser(Bag)
        Zp_6.Controle_Initialiser(Bag)
        Zp_7.Controle_Initialiser(Bag)
        Zp_8.Controle_Initialiser(Bag)
        Zp_9.Controle_Initialiser(Bag)
        Zp_10.Controle_Initialiser(Bag)
    End Sub
    ''' <summary>
    ''' Rolls back and unloads a loaded record; always returns True, also when nothing was loaded.
    ''' </summary>
    Public Overrides Function Controle_Annuler() As Boolean
        If Not _oclaGestionEntite Is Nothing Then
            If _oclaGestionEntite.EstCharger Then
                _oclaGestionEntite.Annuler()
                _oclaGestionEntite.Decharger()
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Looks up link box chk_Liaison_N in the links panel. Numbers of 10 or more return Nothing, as
    ''' does a number with no matching box, for example 0.
    ''' </summary>
    Private Function GetCheckControl(ByVal p_NumEntite As Object) As CalreVo.Controls.VSCheckBox

        If p_NumEntite < _MAXENTITE Then
            Return CType(pnl_Liaisons.Controls.Item("chk_Liaison_" & p_NumEntite), CalreVo.Controls.VSCheckBox)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Refreshes the controls for the current number and active state. Link boxes from the entity's
    ''' own number to 9 are hidden: entity 4 keeps boxes 1 to 3, entity 1 hides all nine, and for
    ''' entity 10 the loop does not run. This method only hides boxes; it shows none.
    ''' </summary>
    Private Sub f_Active_Controle()
        If Me.Disposing Then Exit Sub
        pnl_Liaisons.Enabled = chk_Actif.Checked

        For intBoucle As Integer = _intNumero To 9
            GetCheckControl(intBoucle).Visible = False
        Next

        ' Entity 1 cannot shift left and entity 10 cannot shift right.
        btn_DecalerGauche.Enabled = _intNumero > 1
        btn_DecalerDroite.Enabled = _intNumero < _MAXENTITE
        Zp_1.Enabled = chk_Actif.Checked
        Zp_2.Enabled = chk_Actif.Checked
        Zp_3.Enabled = chk_Actif.Checked
        Zp_4.Enabled = chk_Actif.Checked
        Zp_5.Enabled = chk_Actif.Checked
        Zp_6.Enabled = chk_Actif.Checked
        Zp_7.Enabled = chk_Actif.Checked
        Zp_8.Enabled = chk_Actif.Checked
        Zp_9.Enabled = chk_Actif.Checked
        Zp_10.Enabled = chk_Actif.Checked
        txt_Nom.Enabled = chk_Actif.Checked
        txt_Designation.Enabled = chk_Actif.Checked
        txt_Identifiant.Enabled = chk_Actif.Checked
        chk_Couleur_Auto.Enabled = chk_Actif.Checked


    End Sub
    ''' <summary>
    ''' Returns False for numbers without a link box instead of failing.
    ''' </summary>
    Public Function Estliee(ByVal p_Num_Entite As Integer) As Boolean
        If GetCheckControl(p_Num_Entite) IsNot Nothing Then
            Return GetCheckControl(p_Num_Entite).Checked
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The number must name an existing link box (1 to 9), because GetCheckControl returns Nothing
    ''' otherwise.
    ''' </summary>
    Public Sub SetTexteLiaison(ByVal p_Num_Entite As Integer, ByVal p_Texte As String)
        GetCheckControl(p_Num_Entite).LabelText = p_Texte
    End Sub
    ''' <summary>
    ''' Unchecking asks for a removal confirmation. If it is cancelled, the box is rechecked while
    ''' the guard is still set, so this handler does not run again. If it is accepted, the name is
    ''' cleared and the name handler is called directly to reset the fields and raise ChangeNom.
    ''' </summary>
    Private Sub chk_Actif_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Actif.CheckedChanged
        Dim p_e As New EventConfigConfirmation


        If _blnCheckModification Then Exit Sub
        _blnCheckModification = True
        If chk_Actif.Checked = False Then

            p_e.Cancel = False
            p_e.Objet = _intNumero
            p_e.TypeConfirmation = eTypeConfirmation.Suppression
            f_Confirmation(p_e)
            If p_e.Cancel Then
                chk_Actif.Checked = True
                _blnCheckModification = False
                Exit Sub
            End If


            txt_Nom.BoxText = String.Empty
            ' The guard is still True here, so the handler's chk_Actif.Checked = False does not
            ' re-enter this method.
            txt_Nom_TextChanged(Nothing, Nothing)

        End If
        RaiseEvent Active(_intNumero, chk_Actif.Checked)
        f_Active_Controle()
        _blnCheckModification = False

    End Sub
    Private Sub ctlConfigEntite_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        f_Active_Controle()
    End Sub
    ''' <summary>
    ''' The refresh uses _intNumero as it stands after the event's listeners have run.
    ''' </summary>
    Private Sub btn_DecalerDroite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DecalerDroite.Click
        RaiseEvent Decalage(_intNumero, _intNumero + 1)
        f_Active_Controle()
    End Sub
    Private Sub btn_DecalerGauche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DecalerGauche.Click
        RaiseEvent Decalage(_intNumero, _intNumero - 1)
        f_Active_Controle()
    End Sub
    ''' <summary>
    ''' Moves a set link from the source box to the destination box and swaps their Enabled states,
    ''' with the guard set so neither change raises Check. Nothing happens unless the source is 1 to
    ''' 9 and currently checked.
    ''' </summary>
    Public Sub ChangeCheck(ByVal p_NumEntiteSource As Integer, ByVal p_NumEntiteDest As Integer)
        Dim p_blnCheck As Boolean
        Dim p_blnActif As Boolean


        If p_NumEntiteSource > 0 And p_NumEntiteSource < _MAXENTITE Then
            If GetCheckControl(p_NumEntiteSource).Checked Then
                _blnCheckModification = True
                p_blnCheck = GetCheckControl(p_NumEntiteSource).Enabled
                p_blnActif = GetCheckControl(p_NumEntiteDest).Enabled
                GetCheckControl(p_NumEntiteSource).Checked = False
                GetCheckControl(p_NumEntiteDest).Checked = True
                GetCheckControl(p_NumEntiteSource).Enabled = p_blnActif
                GetCheckControl(p_NumEntiteDest).Enabled = p_blnCheck
                _blnCheckModification = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets check, enabled and visible state in code; the guard keeps chk_Liaison_CheckedChanged
    ''' from raising Check.
    ''' </summary>
    Public Sub SetCheck(ByVal p_NumEntite As Integer, Optional ByVal p_blnCheck As Boolean = True, Optional ByVal p_blnActif As Boolean = True, Optional ByVal p_Visible As Boolean = True)
        _blnCheckModification = True
        If Not GetCheckControl(p_NumEntite) Is Nothing Then
            GetCheckControl(p_NumEntite).Checked = p_blnCheck
            GetCheckControl(p_NumEntite).Enabled = p_blnActif
            GetCheckControl(p_NumEntite).Visible = p_Visible
        End If
        _blnCheckModification = False
    End Sub
    ''' <summary>
    ''' Like SetTexteLiaison, this needs a number from 1 to 9.
    ''' </summary>
    Public Function GetCheck(ByVal p_NumEntite As Integer) As Boolean
        Return GetCheckControl(p_NumEntite).Checked
    End Function
    Public Function GetCheckActif(ByVal p_NumEntite As Integer) As Boolean
        Return GetCheckControl(p_NumEntite).Enabled
    End Function
    ''' <summary>
    ''' Shared by all nine link boxes. Returns early while the guard is set. Otherwise it raises
    ''' Check so the listener can confirm, and flips the box back if Cancel is set; the guard stops
    ''' that flip from raising Check again.
    ''' </summary>
    Private Sub chk_Liaison_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        chk_Liaison_1.CheckedChanged, _
        chk_Liaison_2.CheckedChanged, _
        chk_Liaison_3.CheckedChanged, _
        chk_Liaison_4.CheckedChanged, _
        chk_Liaison_5.CheckedChanged, _
        chk_Liaison_6.CheckedChanged, _
        chk_Liaison_7.CheckedChanged, _
        chk_Liaison_8.CheckedChanged, _
        chk_Liaison_9.CheckedChanged

        Dim p_chk As CalreVo.Controls.VSCheckBox = CType(sender, CalreVo.Controls.VSCheckBox)
        Dim p_intEntite As Integer
        Dim p_strName As String
        p_strName = p_chk.Name
        ' The linked entity number is parsed from the control name, for example "chk_Liaison_7"
        ' gives 7.
        p_intEntite = CInt(Val(p_strName.Replace("chk_Liaison_", "")))
        Dim p_e As New EventConfigConfirmation
        If _blnCheckModification Then Exit Sub
        _blnCheckModification = True
        p_e.Cancel = False
        p_chk.Tag = p_intEntite
        p_e.Objet = sender
        p_e.TypeConfirmation = eTypeConfirmation.Lieson
        RaiseEvent Check(_intNumero, p_intEntite, p_chk.Checked, p_e)
        If p_e.Cancel Then
            p_chk.Checked = Not p_chk.Checked

        End If
        _blnCheckModification = False
    End Sub

    ''' <summary>
    ''' Runs on Validated, not on every keystroke, and only when the trimmed, upper-case name
    ''' differs from the last one seen. For example, "Client" after a stored "CLIENT" changes
    ''' nothing. A blank name clears all fields and unchecks the active box; otherwise the
    ''' identifier and designation are regenerated from the lower-case name.
    ''' </summary>
    Private Sub txt_Nom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Nom.Validated
        If f_Controle_Nom_Modifier(txt_Nom.BoxText) = False Then Exit Sub
        If txt_Nom.BoxText.Trim.Length = 0 Then
            txt_Nom.BoxText = String.Empty
            txt_Identifiant.BoxText = String.Empty
            txt_Designation.BoxText = String.Empty
            ' When the box was checked and the guard is off, this fires chk_Actif_CheckedChanged
            ' and its removal confirmation.
            chk_Actif.Checked = False
            RaiseEvent ChangeNom(_intNumero, Bag.Local.GetText(My.Resources.ID_RES, "_#1191", "Entite %1 non configurée", _intNumero))
        Else
            txt_Identifiant.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0018", "Code %1", txt_Nom.BoxText.ToLower)
            txt_Designation.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0019", "Libellé %1", txt_Nom.BoxText.ToLower)
            RaiseEvent ChangeNom(_intNumero, txt_Nom.BoxText)
        End If

    End Sub
    ''' <summary>
    ''' A cleared identifier is refilled from the name instead of being left blank; the designation
    ''' handler below does the same.
    ''' </summary>
    Private Sub txt_Identifiant_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Identifiant.Validated
        If txt_Identifiant.BoxText.Trim.Length = 0 Then
            txt_Identifiant.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0018", "Code %1", txt_Nom.BoxText.ToLower)
        End If

    End Sub
    Private Sub txt_Designation_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Designation.Validated
        If txt_Designation.BoxText.Trim.Length = 0 Then
            txt_Designation.BoxText = Bag.Local.GetText(My.Resources.ID_RES, "_#0019", "Libellé %1", txt_Nom.BoxText.ToLower)
        End If

    End Sub
    ''' <summary>
    ''' Shared by all ten zones: adds the sender and this entity's number to the zone's confirmation
    ''' request, then passes it to f_Confirmation.
    ''' </summary>
    Private Sub Zp_1_Controle_Donnees_ZoneParametrable(ByRef sender As Object, ByVal p_Numero_Zone As Integer, ByRef e As DirectPlanning.WinLayer.EventConfigConfirmation) Handles Zp_1.Controle_Donnees_ZoneParametrable, Zp_10.Controle_Donnees_ZoneParametrable, Zp_9.Controle_Donnees_ZoneParametrable, Zp_8.Controle_Donnees_ZoneParametrable, Zp_7.Controle_Donnees_ZoneParametrable, Zp_6.Controle_Donnees_ZoneParametrable, Zp_5.Controle_Donnees_ZoneParametrable, Zp_4.Controle_Donnees_ZoneParametrable, Zp_3.Controle_Donnees_ZoneParametrable, Zp_2.Controle_Donnees_ZoneParametrable
        e.Objet = sender
        e.Numero = Numero
        f_Confirmation(e)

    End Sub

    ''' <summary>
    ''' Updates _strNomCourant as a side effect, so a second call with the same name returns False.
    ''' </summary>
    Private Function f_Controle_Nom_Modifier(ByVal p_strNom As String) As Boolean
        If _strNomCourant <> p_strNom.Trim.ToUpper Then
            _strNomCourant = p_strNom.Trim.ToUpper
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Shows the management object's message owned by the containing form and returns the button
    ''' pressed in p_Args.Retour. Without a containing form, nothing is shown and Retour keeps its
    ''' previous value.
    ''' </summary>
    Private Sub _oclaGestionEntite_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As DirectPlanning.AppLayer.AppGestionArg) Handles _oclaGestionEntite.Message

        If Not Formulaire_Conteneur Is Nothing Then
            p_Args.Retour = MessageBox.Show(Formulaire_Conteneur, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        End If
    End Sub
    ''' <summary>
    ''' Short form of the message above, with no default button or options; also skipped when there
    ''' is no containing form.
    ''' </summary>
    Private Sub _oclaGestionEntite_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As DirectPlanning.AppLayer.AppGestionArg) Handles _oclaGestionEntite.Message_Court
        If Not Formulaire_Conteneur Is Nothing Then
            p_Args.Retour = MessageBox.Show(Formulaire_Conteneur, p_strMessage, p_strTitre, p_Boutons, p_Icon)
        End If
    End Sub
End Class
