' Provides a settings panel for one numbered technical element: an active flag, a name, a code, a
' label, and an automatic-colour flag. All record access goes through the manager `_oclaGestion`.
' `Controle_Charger` creates the manager and fills the fields, so it must run before
' `Controle_Valider`, `Controle_Sauvegarder` or the checkbox handler, which use the manager
' without a null check. The automatic-colour flag is not stored in the record but at index `Numero
' - 1` of a Boolean array in the system registry, which all element numbers share. The `Active`
' and `ChangeNom` events tell the container when the element is switched on or off or renamed.
#Region " Imports "
#End Region
#Region " Class "
Partial Public Class ctlConfigElementTechnique
    Inherits DirectPlanning.WinLayer.ctlConfigBase
    '---------------------------------------------------------------------------------------
    ' Rôle : Controle de configuration des elements techniques du référentiel peuplement
    '---------------------------------------------------------------------------------------

#Region " INIT "

    ''' <summary>
    ''' The bag goes to the base control. `InitializeComponent` must run before any child control is
    ''' touched by the localisation or event code.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByVal p_intNumero As Integer)

        MyBase.New(p_oBag)

        InitializeComponent()

        ' The field is set directly rather than through `Numero`, so no captions are rebuilt
        ' during construction. They are filled later by `Controle_Localiser`.
        _intNumero = p_intNumero


    End Sub
#End Region
#Region "Accesseurs"
    Private _intNumero As Integer
    '''<summary>
    ''' Accesseur au numero de l'élément technique.
    ''' </summary>
    Public Property Numero() As Integer
        Get
            Return _intNumero
        End Get
        Set(ByVal Value As Integer)
            ' The number is part of the `chk_Actif` caption, so the captions are rebuilt on every
            ' change. `_strTitre`, built in `Controle_Initialiser`, is not recomputed here.
            _intNumero = Value
            Controle_Localiser()
        End Set
    End Property

    '''<summary>
    ''' Accesseur à l'etat Actif du controle
    ''' </summary>
    Public ReadOnly Property EstActive() As Boolean
        Get
            ' Reflects what is on screen, not the stored record. An element only becomes active in
            ' storage once `Controle_Sauvegarder` has run.
            Return chk_Actif.Checked
        End Get

    End Property
#End Region
#Region "Variables"
    ''' <summary>
    ''' Upper bound for the shared colour array. `ReDim Preserve a(20)` produces 21 slots (0 to 20),
    ''' which covers element numbers 1 to 21 at index `Numero - 1`.
    ''' </summary>
    Private Const _MAXELEMENT As Integer = 20

#End Region
#Region "Evènements"
    ''' <summary>
    ''' Raised from `chk_Actif_CheckedChanged` after any deactivation has been confirmed, carrying
    ''' the new checkbox state.
    ''' </summary>
    Public Event Active(ByVal p_Num_Entite As Integer, ByVal p_blnActif As Boolean)
    ''' <summary>
    ''' Raised when the name really changes on validation of `txt_Element`, and also after a failed
    ''' save, so the container can redisplay the restored name.
    ''' </summary>
    Public Event ChangeNom(ByVal p_Num_Entite As Integer, ByVal p_Nom As String)
#End Region
#Region " Gestionnaires associés "


    ''' <summary>
    ''' `WithEvents`, so the `Message` and `Message_Court` handlers at the end follow whichever
    ''' instance is assigned. `Controle_Valider` may replace this instance.
    ''' </summary>
    Private WithEvents _oclaGestion As claAppGestionConfigElementTechnique

#End Region
#Region "Membres privés"
    ''' <summary>
    ''' Reference name used by `f_Controle_Nom_Modifier` to decide whether an edit counts as a
    ''' rename.
    ''' </summary>
    Private _strNomCourant As String
#End Region
#Region "Membres Publiques"

#End Region
#Region "Membres Héritées"


    ''' <summary>Initialise les textes.</summary>
    Public Overrides Sub Controle_Initialiser()

        MyBase.Controle_Initialiser()

        _strCode_Localisation = "_#2506"
        ' The `%1` placeholder receives the element number. With number 3 the default text gives
        ' "Configuration de l'élément technique 3".
        _strTitre = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2906", "Configuration de l'élément technique %1", New String() {CStr(_intNumero)})
    End Sub
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        chk_Actif.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1186", "Activer l'élément technique %1 et le nommer", New String() {CStr(_intNumero)})
        Me.lin_Element.Text = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2907", "Propriétés de l'élément technique")
        Me.txt_CodElement.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2908", "Identifiant unique de l'élément technique")
        Me.txt_LibElement.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2909", "Désignation de l'élément technique")
        Me.chk_CouleurAuto.LabelText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#2910", "Attribuer automatiquement une couleur à chaque création de cet élément technique")
    End Sub
    ''' <summary> Validation des données saisies </summary>
    ''' <param name="_oPlanning">[in] Objet appPlanning </param>
    ''' <returns> Retourne vrai si le controle peut-être sauvegarder</returns>
    Public Overrides Function Controle_Valider(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean

        ' An inactive element has nothing to check, so it validates as True.
        Dim blnRetour As Boolean = True
        Dim blnChargement As Boolean
        Dim intErreur As Integer
        If chk_Actif.Checked = True Then

            ' Si jamais on a pas charger le gestionnaire : Create enregistrement
            If _oclaGestion.EstCharger = False Then
                ' With no loaded record, a fresh manager is created and a record added for this
                ' number, so the entered values can be validated as a would-be new record.
                ' `blnChargement` marks it to be unloaded at the end, so validation leaves nothing
                ' loaded.
                _oclaGestion = New claAppGestionConfigElementTechnique(Bag, _oPlanning)
                _oclaGestion.Ajouter(CStr(_intNumero))
                blnChargement = True
            End If

            ' If `Ajouter` did not load a record, the values are not checked and the result stays
            ' True.
            If _oclaGestion.EstCharger = True Then
                _oclaGestion.Enregistrement.LABEL_COD_ELEMENT_TECHNIQUE = txt_CodElement.BoxText
                _oclaGestion.Enregistrement.LABEL_ELEMENT_TECHNIQUE = txt_Element.BoxText
                _oclaGestion.Enregistrement.LABEL_LIB_ELEMENT_TECHNIQUE = txt_LibElement.BoxText
                ' The error code is not used here; only the Boolean result decides whether saving
                ' may go on.
                blnRetour = _oclaGestion.Valider(intErreur)
            End If

            If blnChargement Then _oclaGestion.Decharger()
        End If

        Return blnRetour

    End Function
    ''' <summary>Sauvegarde des données saisies </summary>
    ''' <param name="_oPlanning">[in] Objet appPlanning en cours</param>
    ''' <returns>Retourne vrai si la sauvegarde est réussie</returns>
    Public Overrides Function Controle_Sauvegarder(ByRef _oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Sauvegarder(_oPlanning)

        ' `blnCreated` records whether this call added the record. On a validation failure it
        ' decides between clearing the fields and restoring them.
        Dim blnCreated As Boolean = False
        Dim intErreur As Integer

        ' Si jamais on a pas charger le gestionnaire : Create enregistrement
        If _oclaGestion.EstCharger = False Then
            ' An unloaded record is created only when the element is active and has a non-blank
            ' name.
            If Not (txt_Element.BoxText.Trim.Length = 0 Or chk_Actif.Checked = False) Then
                _oclaGestion.Ajouter(CStr(_intNumero))
                blnCreated = True
            End If
        Else
            ' A loaded record whose element was unchecked or left without a name is deleted. This
            ' is where a deactivation confirmed in `chk_Actif_CheckedChanged` actually reaches
            ' storage.
            If txt_Element.BoxText.Trim.Length = 0 Or chk_Actif.Checked = False Then
                _oclaGestion.Supprimer()
                Return True
            End If
        End If


        ' If `Ajouter` loaded nothing, there is nothing to write and the save reports success.
        If _oclaGestion.EstCharger = True Then
            _oclaGestion.Enregistrement.LABEL_COD_ELEMENT_TECHNIQUE = txt_CodElement.BoxText
            _oclaGestion.Enregistrement.LABEL_ELEMENT_TECHNIQUE = txt_Element.BoxText
            _oclaGestion.Enregistrement.LABEL_LIB_ELEMENT_TECHNIQUE = txt_LibElement.BoxText
            If Not _oclaGestion.Valider(intErreur) Then
                ' Error codes: 1 for the label, 2 for a duplicate identifier, 3 for creation.
                ' Every code gets the same handling below.
                Select Case intErreur
                    Case 1  'Erreur Label
                    Case 2  ' doublon id
                    Case 3  ' Cd create

                End Select
                If blnCreated = True Then   ' Si l'enregistrementn'a pas était crée il faut reinitialiser les champs pour éviter que une croix rouge puisse apparaitre ulterieurement
                    ' A record created by this call is unloaded and the fields emptied, so the
                    ' control does not show an element that was never stored.
                    _oclaGestion.Decharger()

                    txt_Element.BoxText = String.Empty
                    txt_CodElement.BoxText = String.Empty
                    txt_LibElement.BoxText = String.Empty

                    Me._strNomCourant = String.Empty
                Else

                    ' For an existing record, the fields and the reference name are reloaded from
                    ' the record's current values.
                    txt_Element.BoxText = _oclaGestion.Enregistrement.LABEL_ELEMENT_TECHNIQUE
                    txt_CodElement.BoxText = _oclaGestion.Enregistrement.LABEL_COD_ELEMENT_TECHNIQUE
                    txt_LibElement.BoxText = _oclaGestion.Enregistrement.LABEL_LIB_ELEMENT_TECHNIQUE
                    _strNomCourant = txt_Element.BoxText

                End If
                RaiseEvent ChangeNom(_intNumero, txt_Element.BoxText)
                Me.Refresh()
                Return False
            End If

            If Not _oclaGestion.Enregistrer Then

                Return False

            Else
                ' The flag for element N lives at index N-1. For example, element 3 writes index
                ' 2.
                Dim tab_Couleur As Boolean() = CType(_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                eChapitreSysRegistre.PARAMETRE_SYSTEME, _
                                                eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, _
                                                eCleSysRegistre_AttibutionCouleur.ELTCOULEURAUTO), Boolean())
                ' The array is always resized to 21 slots: a missing array is created, a shorter
                ' one is padded with False, and entries beyond index 20 are dropped.
                ReDim Preserve tab_Couleur(_MAXELEMENT)
                If tab_Couleur.Length >= _intNumero Then
                    tab_Couleur(_intNumero - 1) = chk_CouleurAuto.Checked
                End If

                ' The whole array is written back, so the flags of other elements keep the values
                ' just read.
                _oPlanning.SysRegistre.Set_Valeur_Registre( _
                        eChapitreSysRegistre.PARAMETRE_SYSTEME, _
                        eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, _
                        eCleSysRegistre_AttibutionCouleur.ELTCOULEURAUTO, _
                        tab_Couleur)

            End If
        End If
        Return True

    End Function
    ''' <summary> Chargement / Initialisation du controle </summary>
    ''' <param name="p_oPlanning">[in] Objet appPlanning courant </param>
    ''' <returns> Retourne vrai si le chargement s'est fait normalement </returns>
    Public Overrides Function Controle_Charger(ByRef p_oPlanning As AppLayer.ClaAppPlanning) As Boolean
        MyBase.Controle_Charger(p_oPlanning)

        ' The manager is created only once. Later calls reuse it and simply reload the record for
        ' the current number.
        If _oclaGestion Is Nothing Then _oclaGestion = New claAppGestionConfigElementTechnique(Bag, p_oPlanning)
        _oclaGestion.Charger(_intNumero)

        ' With no record for this number, the fields and checkbox keep their current values.
        If Not _oclaGestion.Enregistrement Is Nothing Then
            ' An element counts as active exactly when its stored name is non-blank, which matches
            ' the rule `Controle_Sauvegarder` uses to delete.
            chk_Actif.Checked = _oclaGestion.Enregistrement.LABEL_ELEMENT_TECHNIQUE.Trim.Length > 0
            txt_CodElement.BoxText = _oclaGestion.Enregistrement.LABEL_COD_ELEMENT_TECHNIQUE
            txt_Element.BoxText = _oclaGestion.Enregistrement.LABEL_ELEMENT_TECHNIQUE
            txt_LibElement.BoxText = _oclaGestion.Enregistrement.LABEL_LIB_ELEMENT_TECHNIQUE

            Dim tab_Couleur As Boolean() = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre( _
                                                eChapitreSysRegistre.PARAMETRE_SYSTEME, _
                                                eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, _
                                                eCleSysRegistre_AttibutionCouleur.ELTCOULEURAUTO), Boolean())
            ' A missing array, or one shorter than 20, is grown to 21 slots padded with False
            ' before it is read.
            If tab_Couleur Is Nothing OrElse tab_Couleur.Length < _MAXELEMENT Then ReDim Preserve tab_Couleur(_MAXELEMENT)
            ' With a 21-slot array this reads the flag for numbers 1 to 20. A larger number leaves
            ' `chk_CouleurAuto` unchanged.
            If tab_Couleur.Length > _intNumero Then
                chk_CouleurAuto.Checked = tab_Couleur(_intNumero - 1)
            End If

            ' The possibly padded array is written back even when only loading, so later reads
            ' find at least 21 slots.
            p_oPlanning.SysRegistre.Set_Valeur_Registre( _
                        eChapitreSysRegistre.PARAMETRE_SYSTEME, _
                        eSousChapitreSysRegistre_General.PARAMETRE_SYSTEME, _
                        eCleSysRegistre_AttibutionCouleur.ELTCOULEURAUTO, _
                        tab_Couleur)

            ' The name is kept trimmed and upper-case because f_Controle_Nom_Modifier compares
            ' trimmed upper-case text. A change of case or spaces alone does not count as a rename.
            _strNomCourant = _oclaGestion.Enregistrement.LABEL_ELEMENT_TECHNIQUE.Trim.ToUpper
        End If


        ' Enables or clears the input fields to match the active flag just loaded.
        Me.f_Active_Controle()

        Return True

    End Function
    ''' <summary>Annulation des saisies</summary>
    Public Overrides Function Controle_Annuler() As Boolean

        ' Cancelling is only needed when a record is loaded. It is then undone and unloaded, and
        ' the method reports success either way.
        If Not _oclaGestion Is Nothing AndAlso _oclaGestion.EstCharger Then
            _oclaGestion.Annuler()
            _oclaGestion.Decharger()
        End If
        Return True
    End Function
#End Region
#Region "Fonctions privés"

    Private Sub f_Active_Controle()

        ' Stops the fields from being changed while the control is being torn down.
        If Me.Disposing Then Exit Sub

        Me.txt_Element.Enabled = Me.chk_Actif.Checked
        Me.txt_CodElement.Enabled = Me.chk_Actif.Checked
        Me.txt_LibElement.Enabled = Me.chk_Actif.Checked
        Me.chk_CouleurAuto.Enabled = Me.chk_Actif.Checked

        ' Deactivating clears the three text fields, so the blank name later makes
        ' `Controle_Sauvegarder` delete the record. The colour checkbox is only disabled.
        If chk_Actif.Checked = False Then

            txt_Element.BoxText = String.Empty
            txt_CodElement.BoxText = String.Empty
            txt_LibElement.BoxText = String.Empty
            chk_CouleurAuto.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Compares trimmed upper-case text and moves the reference to the new value when they differ.
    ''' For example, " foo " against a reference of "FOO" is not a rename.
    ''' </summary>
    Private Function f_Controle_Nom_Modifier(ByVal p_strNom As String) As Boolean
        If _strNomCourant <> p_strNom.Trim.ToUpper Then
            _strNomCourant = p_strNom.Trim.ToUpper
            Return True
        End If
        Return False
    End Function

#End Region
#Region "Controles événements associés"

    Private Sub chk_Actif_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Actif.CheckedChanged
        ' Carries the cancel decision for this handler only; ticking the box needs no
        ' confirmation.
        Dim oArg As New EventConfigConfirmation

        If chk_Actif.Checked = False Then
            oArg.Cancel = False

            oArg.Objet = _intNumero
            oArg.TypeConfirmation = eTypeConfirmation.OBJET
            Dim strMessage, strTitre As String

            ' Three outcomes are possible. If `Controle_Supprimer()` refuses, deletion is blocked
            ' with an error. If the check with True fails, the element is used elsewhere in the
            ' configuration and the user is warned and asked. Otherwise a plain data-loss warning
            ' asks for confirmation.
            If Not _oclaGestion.Controle_Supprimer() Then
                strMessage = _oclaGestion.Dernier_Message
                strTitre = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1187", "Suppression de l'élément technique %1", New String() {CStr(_intNumero)})

                Windows.Forms.MessageBox.Show( _
                    Me.ParentForm, _
                    strMessage, _
                    strTitre, _
                    Windows.Forms.MessageBoxButtons.OK, _
                    Windows.Forms.MessageBoxIcon.Error)

                oArg.Cancel = True

            ElseIf Not _oclaGestion.Controle_Supprimer(True) Then
                strMessage = _oclaGestion.Dernier_Message
                strMessage = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1188", "Attention, cet élément technique intervient dans la configuration de DirectPlanning pour décrire des temps de réglage, cadences ou temps de transition. Cette désactivation supprimera cette configuration ainsi que la liste des valeurs saisies pour cet élément technique.") & Environment.NewLine & _
                    Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1189", "Confirmez-vous cette suppression ?")

                strTitre = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1187", "Suppression de l'élément technique %1", New String() {CStr(_intNumero)})

                If Windows.Forms.MessageBox.Show( _
                     Me.ParentForm, _
                     strMessage, _
                     strTitre, _
                     Windows.Forms.MessageBoxButtons.YesNo, _
                     Windows.Forms.MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then

                    oArg.Cancel = True
                End If

            Else
                strMessage = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1190", "Attention, en désactivant cet élément technique, vous allez perdre toutes les données qu'il contient.") & Environment.NewLine & _
                    Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1189", "Confirmez-vous cette suppression ?")

                strTitre = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#1187", "Suppression de l'élément technique %1", New String() {CStr(_intNumero)})

                If Windows.Forms.MessageBox.Show( _
                    Me.ParentForm, _
                    strMessage, _
                    strTitre, _
                    Windows.Forms.MessageBoxButtons.YesNo, _
                    Windows.Forms.MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then

                    oArg.Cancel = True
                End If
            End If


            If oArg.Cancel Then
                ' Re-ticking the box runs this handler again with `Checked` True, which raises
                ' `Active(True)` and re-enables the fields. This outer call then exits without
                ' raising a second event.
                chk_Actif.Checked = True
                Exit Sub
            End If
        End If


        ' Nothing is deleted yet; the container learns the new state, and storage changes only
        ' when `Controle_Sauvegarder` runs.
        RaiseEvent Active(_intNumero, chk_Actif.Checked)


        Me.f_Active_Controle()


    End Sub

    Private Sub txt_Element_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Element.Validated
        ' Only a real rename (ignoring case and surrounding spaces) raises `ChangeNom` and
        ' overwrites any code and label already typed.
        If f_Controle_Nom_Modifier(txt_Element.BoxText.Trim) Then

            RaiseEvent ChangeNom(_intNumero, txt_Element.BoxText)

            ' The defaults use the lower-cased name. For a name "Epaisseur", the default texts
            ' give "Code epaisseur" and "Libellé epaisseur".
            Me.txt_CodElement.BoxText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#0018", "Code %1", New String() {txt_Element.BoxText.Trim.ToLower})
            Me.txt_LibElement.BoxText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#0019", "Libellé %1", New String() {txt_Element.BoxText.Trim.ToLower})
        End If


    End Sub



    Private Sub txt_LibElement_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_LibElement.Validated
        ' A label left blank is refilled with the name-based default, so a saved element never has
        ' an empty label from this field.
        If Me.txt_LibElement.BoxText.Trim.Length = 0 Then

            Me.txt_LibElement.BoxText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#0019", "Libellé %1", New String() {txt_Element.BoxText.Trim.ToLower})

        End If

    End Sub

    Private Sub txt_CodElement_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CodElement.Validated
        ' A code left blank is refilled in the same way, from the lower-cased name.
        If Me.txt_CodElement.BoxText.Trim.Length = 0 Then

            Me.txt_CodElement.BoxText = Bag.Local.GetText(CInt(My.Resources.ID_RES), "_#0018", "Code %1", New String() {txt_Element.BoxText.Trim.ToLower})

        End If

    End Sub

    Private Sub _oclaGestion_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaGestion.Message

        ' Shows the manager's message over the container form and returns the clicked button in
        ' `p_Args.Retour`. Without a container form no box appears and `Retour` is left unchanged.
        If Not MyBase.Formulaire_Conteneur Is Nothing Then
            p_Args.Retour = Windows.Forms.MessageBox.Show(MyBase.Formulaire_Conteneur, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
        End If
    End Sub


    Private Sub _oclaGestion_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaGestion.Message_Court

        ' Same as the handler above, for messages that have no default button or options.
        If Not MyBase.Formulaire_Conteneur Is Nothing Then
            p_Args.Retour = Windows.Forms.MessageBox.Show(MyBase.Formulaire_Conteneur, p_strMessage, p_strTitre, p_Boutons, p_Icon)
        End If
    End Sub


#End Region


End Class
#End Region
