' Lets the user choose how an activity's rate (cadence) and setup duration (réglage) are imposed
' on a compatible machine, and keeps the form's controls in line with that choice. The cadence
' load method reads the imposition type from the shared activity-resource object and sets the
' checkbox, radio buttons, entry buttons and imposed-value box to match. The toggle methods turn a
' checkbox change into a new imposition type and pass it to the matching change function. That
' function may ask for confirmation, sets the controls, writes the type to the activity-resource
' object, resets stored values, and for range or technical-element types opens a modal entry form
' that works on the same objects; the display is reloaded when that form closes. The
' _blnFormulaireCharger flag is cleared while controls are being changed, and the toggle methods
' return at once while it is false.
#Region " Imports "

Imports DirectPlanning.AppLayer
Imports DirectPlanning.WinLayer.Tools
Imports CalreVo.Ordo
Imports CalreVo.Kernel
Imports CalreVo.Data

#End Region

Partial Public Class frmMachinesCompatibles
    Inherits System.Windows.Forms.Form

#Region " Cadence "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Charge les données de la machine compatible cadence
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub f_Charger_Info_Machine_Compatible_Cadence()
        ' These constants only name True and False; they are combined with And below, so a control
        ' is enabled only when every condition holds.
        Const cnt_OUI As Boolean = True
        Const cnt_NON As Boolean = False
        ' Stays 0 when no resource is loaded, which keeps both technical-element radio buttons
        ' disabled in every branch below.
        Dim intNbElementTechnique As Integer = 0
        ' Cleared for the whole load so the toggle methods, which return while the flag is false,
        ' do nothing while the controls are set here; it is set back at the end even when nothing
        ' was loaded.
        _blnFormulaireCharger = False
        If _oclaRessource IsNot Nothing Then
            intNbElementTechnique = _oclaRessource.Elements_Techniques_Actifs.Count
        End If
        If _oclaActiviteRessource IsNot Nothing Then
            ' The default rate is shown from the resource's average rate even when the
            ' activity-resource record is not yet loaded.
            txt_Cadence_Defaut.Valeur = _oclaRessource.Enregistrement.CADENCE_MOYENNE
            ' When the record is not loaded, the imposition controls keep whatever state they
            ' already had.
            If _oclaActiviteRessource.EstCharger Then
                'Gérer l'imposition de la cadence
                Select Case _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE
                    ' No imposed rate: the checkbox is unchecked, the imposed value is cleared and
                    ' every option and entry button is disabled.
                    Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Aucune
                        chk_Cadence_Impose.Checked = cnt_NON
                        txt_Cadence_Impose.Valeur = Nothing
                        rdo_Cadence_Impose.Enabled = cnt_NON
                        rdo_Cadence_Plage.Enabled = cnt_NON
                        rdo_Cadence_Plage_1_Tech.Enabled = cnt_NON
                        rdo_Cadence_Plage_2_Tech.Enabled = cnt_NON
                        btn_Cadence_Plage.Enabled = cnt_NON
                        btn_Cadence_Plage_1_Tech.Enabled = cnt_NON
                        btn_Cadence_Plage_2_Tech.Enabled = cnt_NON
                        txt_Cadence_Impose.Enabled = cnt_NON
                        txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                    ' Single imposed rate: the stored CADENCE is shown and the options are enabled
                    ' only with the modification right. The technical-element options also need
                    ' enough active elements; with exactly one, the 1-element option is enabled
                    ' and the 2-element option stays disabled. All entry buttons stay off because
                    ' the value is typed directly.
                    Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique
                        chk_Cadence_Impose.Checked = cnt_OUI
                        rdo_Cadence_Impose.Checked = cnt_OUI
                        txt_Cadence_Impose.BoxText = CStr(_oclaActiviteRessource.Enregistrement.CADENCE)
                        rdo_Cadence_Impose.Enabled = cnt_OUI And _blnDroitModification
                        txt_Cadence_Impose.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage_1_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 1 And _blnDroitModification
                        rdo_Cadence_Plage_2_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 2 And _blnDroitModification
                        btn_Cadence_Plage.Enabled = cnt_NON
                        btn_Cadence_Plage_1_Tech.Enabled = cnt_NON
                        btn_Cadence_Plage_2_Tech.Enabled = cnt_NON
                        ' A zero rate is shown in salmon, the same colour the change function uses
                        ' when it switches to a single rate and starts the box at 0.
                        If _oclaActiviteRessource.Enregistrement.CADENCE = 0 Then
                            txt_Cadence_Impose.BoxBackColor = Color.Salmon
                        Else
                            txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                        End If
                    ' Range mode: only the range entry button is enabled, and it does not depend
                    ' on _blnDroitModification. A user without the right can still open the entry
                    ' form, which is then configured for consultation.
                    Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Plage
                        chk_Cadence_Impose.Checked = cnt_OUI
                        rdo_Cadence_Plage.Checked = cnt_OUI
                        txt_Cadence_Impose.Valeur = Nothing
                        rdo_Cadence_Impose.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage_1_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 1 And _blnDroitModification
                        rdo_Cadence_Plage_2_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 2 And _blnDroitModification
                        btn_Cadence_Plage.Enabled = cnt_OUI
                        btn_Cadence_Plage_1_Tech.Enabled = cnt_NON
                        btn_Cadence_Plage_2_Tech.Enabled = cnt_NON
                        txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                        txt_Cadence_Impose.Enabled = cnt_NON
                    ' Rate by one technical element: only its entry button is enabled, again
                    ' regardless of the modification right. The imposed value box is cleared and
                    ' disabled.
                    Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1
                        chk_Cadence_Impose.Checked = cnt_OUI
                        rdo_Cadence_Plage_1_Tech.Checked = cnt_OUI
                        txt_Cadence_Impose.Valeur = Nothing
                        rdo_Cadence_Impose.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage_1_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 1 And _blnDroitModification
                        rdo_Cadence_Plage_2_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 2 And _blnDroitModification
                        btn_Cadence_Plage.Enabled = cnt_NON
                        btn_Cadence_Plage_1_Tech.Enabled = cnt_OUI
                        btn_Cadence_Plage_2_Tech.Enabled = cnt_NON
                        txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                        txt_Cadence_Impose.Enabled = cnt_NON
                    ' Rate by two technical elements: same pattern as the one-element case, but
                    ' only the two-element entry button is enabled.
                    Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_2
                        chk_Cadence_Impose.Checked = cnt_OUI
                        rdo_Cadence_Plage_2_Tech.Checked = cnt_OUI
                        txt_Cadence_Impose.Valeur = Nothing
                        rdo_Cadence_Impose.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage.Enabled = cnt_OUI And _blnDroitModification
                        rdo_Cadence_Plage_1_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 1 And _blnDroitModification
                        rdo_Cadence_Plage_2_Tech.Enabled = cnt_OUI And intNbElementTechnique >= 2 And _blnDroitModification
                        btn_Cadence_Plage.Enabled = cnt_NON
                        btn_Cadence_Plage_1_Tech.Enabled = cnt_NON
                        btn_Cadence_Plage_2_Tech.Enabled = cnt_OUI
                        txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                        txt_Cadence_Impose.Enabled = cnt_NON
                End Select

                'Initialise la valeur de la cadence par défaut
                txt_Cadence_Defaut.BoxText = CStr(_oclaRessource.Enregistrement.CADENCE_MOYENNE)
                ' The unit label is the activity's work-unit label followed by "/h", so a unit
                ' labelled "pièces" is displayed as "pièces/h".
                txt_Cadence_Defaut.LabelUnite = _oclaActivite.Enregistrement.UNITE_OEUVRERow.LIB_UNITE_OEUVRE & "/h"

                'Initialise l'unité de la cadence saisissable
                txt_Cadence_Impose.LabelUnite = _oclaActivite.Enregistrement.UNITE_OEUVRERow.LIB_UNITE_OEUVRE & "/h"

            End If
        End If
        ' Set again even when nothing was loaded, so the toggle methods respond afterwards.
        _blnFormulaireCharger = True
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Active les options pour la cadence impose
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub f_Active_Option_Cadence(ByVal p_Actif As Boolean)
        ' Runs when the user checks or unchecks the imposed-rate box. Checking asks for a single
        ' imposed rate and unchecking asks for none. If the change is refused, the checkbox is put
        ' back.
        Dim intNbElementTechnique As Integer = 0
        If _oclaRessource Is Nothing Then Return
        If Not _oclaRessource.EstCharger Then Return
        ' Returns while the form is loading or while this method itself is changing the checkbox,
        ' so it does not run twice for one user action.
        If Not _blnFormulaireCharger Then Return
        ' Cleared before the change so that resetting the checkbox below does not call back into
        ' this method.
        _blnFormulaireCharger = False
        If p_Actif Then
            If Not f_Action_Option_Cadence_Change(claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique) Then
                ' A refusal happens when the type is already the requested one or when the user
                ' declines the confirmation. For example, unchecking while the type is a range
                ' with saved rows, then answering No, re-checks the box and leaves the record
                ' unchanged.
                chk_Cadence_Impose.Checked = Not p_Actif
                _blnFormulaireCharger = True
                Return
            End If
        Else
            If Not f_Action_Option_Cadence_Change(claAppGestionActiviteRessource.cntTypeImpositionCadence_Aucune) Then
                chk_Cadence_Impose.Checked = Not p_Actif
                _blnFormulaireCharger = True
                Return
            End If
        End If
        ' These two options follow p_Actif alone. The technical-element options below also need
        ' the modification right and enough active elements.
        rdo_Cadence_Impose.Enabled = p_Actif
        rdo_Cadence_Plage.Enabled = p_Actif
        intNbElementTechnique = _oclaRessource.Elements_Techniques_Actifs.Count
        rdo_Cadence_Plage_1_Tech.Enabled = _blnDroitModification And p_Actif And intNbElementTechnique >= 1
        rdo_Cadence_Plage_2_Tech.Enabled = _blnDroitModification And p_Actif And intNbElementTechnique >= 2
        ' Both possible new types, single rate and none, use no range entry, so every range entry
        ' button is disabled.
        btn_Cadence_Plage.Enabled = False
        btn_Cadence_Plage_1_Tech.Enabled = False
        btn_Cadence_Plage_2_Tech.Enabled = False
        _blnFormulaireCharger = True
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Action à la validation du changement du type d'imposition de la cadence
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function f_Action_Option_Cadence_Change(ByVal p_intOption As Integer) As Boolean
        ' Returns True only when the requested type was applied. A request for the current type,
        ' or a refusal of the confirmation, returns False without touching the record.
        Dim blnAucunChangement As Boolean = False
        Dim blnAucuneCadencePlage As Boolean = True
        Dim oNoeud As TreeNode

        'Récupère le noeud selectionné
        oNoeud = trv_Machines_Compatibles.SelectedNode

        'Charger l'activité ressource
        If Not _oclaActiviteRessource.EstCharger Then
            ' Loads the record for the current activity and the selected resource so that
            ' TYPE_IMPOSITION_CADENCE can be compared below.
            Call _oclaActiviteRessource.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, CType(oNoeud.Tag, dsRessource0.RESSOURCERow).COD_RESSOURCE)
        End If

        'Vérifier si on à pas choisie d'imposer la même cadence
        If p_intOption = _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE Then
            blnAucunChangement = True
        End If

        'Message demandant la confirmation de la suppression des plages de cadence
        Dim strMessage As String = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1419", "Le changement de la configuration des cadences va provoquer la réinitialisation des données.%/%/Etes-vous sûr de vouloir continuer ?")
        Dim strTitre As String = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1411", "Confirmation")

        'Charger les plages de cadence
        Call _oclaActiviteRessource.Charger_RessourceCadence()
        ' Range data counts as present when there is at least one range row, or when QUANTITE_2 is
        ' set and above zero.
        If _oclaActiviteRessource.ActiviteCadence.Enregistrements.Length > 0 OrElse _
                (Not _oclaActiviteRessource.Enregistrement.IsQUANTITE_2Null AndAlso _
                _oclaActiviteRessource.Enregistrement.QUANTITE_2 > 0) Then
            blnAucuneCadencePlage = False
        End If

        ' Asks for confirmation only when all three hold: the current type compares greater than
        ' the single-rate type, range data exists, and the type really changes. Because AndAlso
        ' stops early, the message box appears only in that case. Answering No restores
        ' p_intOption to the stored type and marks no change.
        If _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE > claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique _
                AndAlso Not blnAucuneCadencePlage _
                AndAlso Not blnAucunChangement _
                AndAlso System.Windows.Forms.MessageBox.Show(Me, strMessage, strTitre, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
            'Récupère l'ancien état de l'option
            p_intOption = _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE

            'Signal qu'il ne faut rien changer et donc retourner à l'ancien état des options
            blnAucunChangement = True
        End If
        ' Sets the controls for the new type before writing it, so the form already matches when
        ' an entry form opens below.
        If Not blnAucunChangement Then

            'Grise toutes les options
            Select Case p_intOption
                ' None: every entry control is disabled and every radio button unchecked.
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Aucune
                    btn_Cadence_Plage.Enabled = False
                    btn_Cadence_Plage_1_Tech.Enabled = False
                    btn_Cadence_Plage_2_Tech.Enabled = False
                    txt_Cadence_Impose.Enabled = False
                    rdo_Cadence_Impose.Checked = False
                    rdo_Cadence_Plage.Checked = False
                    rdo_Cadence_Plage_1_Tech.Checked = False
                    rdo_Cadence_Plage_2_Tech.Checked = False
                    txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                ' Single rate: the value box is enabled and starts at 0, shown in salmon as in the
                ' load method.
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique
                    btn_Cadence_Plage.Enabled = False
                    btn_Cadence_Plage_1_Tech.Enabled = False
                    btn_Cadence_Plage_2_Tech.Enabled = False
                    txt_Cadence_Impose.Enabled = True
                    rdo_Cadence_Impose.Checked = True
                    txt_Cadence_Impose.BoxText = "0"
                    txt_Cadence_Impose.BoxBackColor = Color.Salmon
                ' Range: only the range entry button is enabled and its radio button is checked.
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Plage
                    btn_Cadence_Plage.Enabled = True
                    btn_Cadence_Plage_1_Tech.Enabled = False
                    btn_Cadence_Plage_2_Tech.Enabled = False
                    txt_Cadence_Impose.Enabled = False
                    rdo_Cadence_Plage.Checked = True
                    txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                ' One technical element: only its entry button is enabled and the value box is
                ' disabled.
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1
                    btn_Cadence_Plage.Enabled = False
                    btn_Cadence_Plage_1_Tech.Enabled = True
                    btn_Cadence_Plage_2_Tech.Enabled = False
                    txt_Cadence_Impose.Enabled = False
                    rdo_Cadence_Plage_1_Tech.Checked = True
                    txt_Cadence_Impose.BoxBackColor = SystemColors.Window
                ' Two technical elements: only the two-element entry button is enabled.
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_2
                    btn_Cadence_Plage.Enabled = False
                    btn_Cadence_Plage_1_Tech.Enabled = False
                    btn_Cadence_Plage_2_Tech.Enabled = True
                    txt_Cadence_Impose.Enabled = False
                    rdo_Cadence_Plage_2_Tech.Checked = True
                    txt_Cadence_Impose.BoxBackColor = SystemColors.Window
            End Select

            'Changer le type d'imposition de la cadence
            Call _oclaActiviteRessource.Change_Imposition_Cadence(p_intOption)

            'Init cadence saisi
            txt_Cadence_Impose.BoxText = "0"

            'Modifier pour le changement de type d'imposition.
            Call f_Efface_Cadence_Plage(_oclaActiviteRessource)
            ' Only the range and technical-element types open a modal entry form straight away.
            ' Each of those forms reloads the cadence display when it closes.
            Select Case p_intOption
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Aucune
                    'Ne rien faire
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Unique
                    'Ne rien faire
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Plage
                    Call f_Action_Formulaire_Cadence_Plage()
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1
                    Call f_Action_Formulaire_Cadence_1_Element()
                Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_2
                    Call f_Action_Formulaire_Cadence_2_Elements()
            End Select
        End If

        ' Inverted so that True means the new type was applied.
        Return Not blnAucunChangement
    End Function

    Private Sub f_Efface_Cadence_Plage(ByRef p_claActiviteRessource As claAppGestionActiviteRessource)
        ' Resets rates and quantities 2 to 6 on the record held in _oclaActiviteRessource, in
        ' memory only; nothing is saved here.
        _oclaActiviteRessource.Enregistrement().CADENCE_2 = 0
        _oclaActiviteRessource.Enregistrement().CADENCE_3 = 0
        _oclaActiviteRessource.Enregistrement().CADENCE_4 = 0
        _oclaActiviteRessource.Enregistrement().CADENCE_5 = 0
        _oclaActiviteRessource.Enregistrement().CADENCE_6 = 0
        _oclaActiviteRessource.Enregistrement().QUANTITE_2 = 0
        _oclaActiviteRessource.Enregistrement().QUANTITE_3 = 0
        _oclaActiviteRessource.Enregistrement().QUANTITE_4 = 0
        _oclaActiviteRessource.Enregistrement().QUANTITE_5 = 0
        _oclaActiviteRessource.Enregistrement().QUANTITE_6 = 0
    End Sub

    Private Sub f_Action_Formulaire_Cadence_Plage()
        Dim frmSaisieCadence As frmSaisieCadence

        ' The entry form gets the same context objects as this form and works directly on the
        ' shared activity, resource and activity-resource objects.
        frmSaisieCadence = New frmSaisieCadence(_oBag, _oPlanning)

        ' Range mode uses no technical element, so single-element handling is turned off.
        frmSaisieCadence.Gestion_Un_Element_Technique = False


        ' The form edits data only when this form has the modification right; otherwise it opens
        ' for consultation.
        If _blnDroitModification Then
            Call frmSaisieCadence.Formulaire_Configurer(eModeSaisie.intModeSaisie_Modification, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteCadence)
        Else
            Call frmSaisieCadence.Formulaire_Configurer(eModeSaisie.intModeSaisie_Consultation, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteCadence)
        End If

        ' Modal and owned by this form, so this method waits until the user closes it.
        Call frmSaisieCadence.ShowDialog(Me)

        ' Reloads the cadence controls from the shared activity-resource object, which now holds
        ' whatever the entry form left in it.
        Call f_Charger_Info_Machine_Compatible_Cadence()
        ' The entry form is closed through its own method and then disposed; the local reference
        ' is dropped afterwards.
        frmSaisieCadence.Formulaire_Fermer()
        frmSaisieCadence.Dispose()
        frmSaisieCadence = Nothing
    End Sub

    Private Sub f_Action_Formulaire_Cadence_1_Element()
        Dim frmSaisieCadence As frmSaisieCadence

        ' Same pattern as the range form, but the form is set up for one technical element.
        frmSaisieCadence = New frmSaisieCadence(_oBag, _oPlanning)

        frmSaisieCadence.Gestion_Un_Element_Technique = True
        ' Passes the reference quantity and the first cadence element code kept on this form, so
        ' rates can be entered against that element.
        frmSaisieCadence.Quantite_Reference = _intQuantite_Reference
        frmSaisieCadence.Code_Element_Technique_1 = _strCodeElementTechnique_Passage_1


        ' As for the range form, the mode depends only on the modification right.
        If _blnDroitModification Then
            Call frmSaisieCadence.Formulaire_Configurer(eModeSaisie.intModeSaisie_Modification, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteCadence)
        Else
            Call frmSaisieCadence.Formulaire_Configurer(eModeSaisie.intModeSaisie_Consultation, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteCadence)
        End If


        Call frmSaisieCadence.ShowDialog(Me)

        ' Refreshes the cadence display after the modal closes.
        Call f_Charger_Info_Machine_Compatible_Cadence()
        frmSaisieCadence.Formulaire_Fermer()
        frmSaisieCadence.Dispose()
        frmSaisieCadence = Nothing
    End Sub

    Private Sub f_Action_Formulaire_Cadence_2_Elements()
        Dim frmSaisieCadence As frmSaisieCadence

        ' Same pattern, with two-element handling and both cadence element codes passed in.
        frmSaisieCadence = New frmSaisieCadence(_oBag, _oPlanning)

        frmSaisieCadence.Gestion_Deux_Elements_Techniques = True
        frmSaisieCadence.Quantite_Reference = _intQuantite_Reference
        frmSaisieCadence.Code_Element_Technique_1 = _strCodeElementTechnique_Passage_1
        frmSaisieCadence.Code_Element_Technique_2 = _strCodeElementTechnique_Passage_2

        If _blnDroitModification Then
            Call frmSaisieCadence.Formulaire_Configurer(eModeSaisie.intModeSaisie_Modification, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteCadence)
        Else
            Call frmSaisieCadence.Formulaire_Configurer(eModeSaisie.intModeSaisie_Consultation, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteCadence)
        End If


        ' Shown modally without passing an owner, unlike the other entry forms here.
        Call frmSaisieCadence.ShowDialog()

        ' Refreshes the cadence display after the modal closes.
        Call f_Charger_Info_Machine_Compatible_Cadence()
        frmSaisieCadence.Formulaire_Fermer()
        frmSaisieCadence.Dispose()
        frmSaisieCadence = Nothing
    End Sub

#End Region

#Region " Réglage "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Active les options pour le réglage impose
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub f_Active_Option_Reglage(ByVal p_Actif As Boolean)
        ' Same protocol as the cadence toggle, applied to setup duration. Checking asks for a
        ' single imposed duration and unchecking asks for none, and the checkbox is put back if
        ' the change is refused.
        Dim intNbElementTechnique As Integer = 0
        If _oclaRessource Is Nothing Then Return
        If Not _oclaRessource.EstCharger Then Return
        ' Prevents re-entry while the form loads or while this method resets the checkbox.
        If Not _blnFormulaireCharger Then Return
        _blnFormulaireCharger = False
        If p_Actif Then
            ' A refused change puts the checkbox back while the flag is still false, so the reset
            ' does not trigger this logic again.
            If Not f_Action_Option_Reglage_Change(claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique) Then
                chk_Reglage_Impose.Checked = Not p_Actif
                _blnFormulaireCharger = True
                Return
            End If
        Else
            If Not f_Action_Option_Reglage_Change(claAppGestionActiviteRessource.cntTypeImpositionReglage_Aucune) Then
                chk_Reglage_Impose.Checked = Not p_Actif
                _blnFormulaireCharger = True
                Return
            End If
        End If
        ' The imposed option follows p_Actif alone. The technical-element options below also need
        ' the modification right and enough active elements, for example two active elements to
        ' enable the two-element option.
        rdo_Reglage_Imposer.Enabled = p_Actif
        intNbElementTechnique = _oclaRessource.Elements_Techniques_Actifs.Count
        rdo_Reglage_1_Tech.Enabled = _blnDroitModification And p_Actif And intNbElementTechnique >= 1
        rdo_Reglage_2_Tech.Enabled = _blnDroitModification And p_Actif And intNbElementTechnique >= 2
        btn_Saisie_Reglage_1_tech.Enabled = False
        btn_Saisie_Reglage_2_Tech.Enabled = False
        ' Unchecking blanks the displayed duration; the value box is then enabled only when the
        ' box is checked.
        If Not p_Actif Then txt_Reglage_Impose.BoxText = String.Empty
        txt_Reglage_Impose.Enabled = p_Actif
        _blnFormulaireCharger = True
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Action à la validation du changement d'imposition du réglage
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function f_Action_Option_Reglage_Change(ByVal p_intOption As Integer) As Boolean
        ' Returns True only when the new setup type was applied, as in the cadence version.
        Dim blnAucunChangement As Boolean = False
        Dim blnAucunePlageReglage As Boolean = True
        Dim oNoeud As TreeNode

        'Récupère le noeud selectionné
        oNoeud = trv_Machines_Compatibles.SelectedNode

        'Charger l'activité ressource
        If Not _oclaActiviteRessource.EstCharger Then
            ' Loads the record for the current activity and the selected resource when it is not
            ' already loaded.
            Call _oclaActiviteRessource.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, CType(oNoeud.Tag, dsRessource0.RESSOURCERow).COD_RESSOURCE)
        End If

        'Vérifier si on à pas choisie d'imposer le même réglage
        If p_intOption = _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE Then
            blnAucunChangement = True
        End If

        'Charger les passages de réglage
        Call _oclaActiviteRessource.Charger_RessourceReglage()
        If _oclaActiviteRessource.ActiviteReglage.Enregistrements.Length > 0 Then
            blnAucunePlageReglage = False
        End If

        'Message demandant la confirmation de la suppression des réglages
        Dim strMessage As String = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1418", "Le changement du configuration des réglages va provoquer la réinitialisation des données.%/%/Etes-vous sûr de vouloir continuer ?")
        Dim strTitre As String = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1411", "Confirmation")
        ' Confirmation is needed only when the current type compares greater than the
        ' single-duration type, setup rows exist and the type really changes. Answering No
        ' restores p_intOption and returns False.
        If _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE > claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique _
                AndAlso Not blnAucunePlageReglage _
                AndAlso Not blnAucunChangement _
                AndAlso System.Windows.Forms.MessageBox.Show(Me, strMessage, strTitre, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then

            'Récupère l'ancien état de l'option
            p_intOption = _oclaActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE

            'Signal qu'il n'y a aucun changement
            blnAucunChangement = True

        End If
        If Not blnAucunChangement Then

            'Grise toutes les options
            Select Case p_intOption
                ' None: every setup entry control is disabled and every option unchecked.
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Aucune
                    btn_Saisie_Reglage_1_tech.Enabled = False
                    btn_Saisie_Reglage_2_Tech.Enabled = False
                    txt_Reglage_Impose.Enabled = False
                    rdo_Reglage_1_Tech.Checked = False
                    rdo_Reglage_2_Tech.Checked = False
                    rdo_Reglage_Imposer.Checked = False
                ' Single duration: only the value box is enabled and the imposed option is
                ' checked.
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique
                    btn_Saisie_Reglage_1_tech.Enabled = False
                    btn_Saisie_Reglage_2_Tech.Enabled = False
                    txt_Reglage_Impose.Enabled = True
                    rdo_Reglage_Imposer.Checked = True
                ' One or two technical elements: only the matching entry button is enabled and its
                ' option checked.
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_1
                    btn_Saisie_Reglage_1_tech.Enabled = True
                    btn_Saisie_Reglage_2_Tech.Enabled = False
                    txt_Reglage_Impose.Enabled = False
                    rdo_Reglage_1_Tech.Checked = True
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_2
                    btn_Saisie_Reglage_1_tech.Enabled = False
                    btn_Saisie_Reglage_2_Tech.Enabled = True
                    txt_Reglage_Impose.Enabled = False
                    rdo_Reglage_2_Tech.Checked = True
            End Select

            'Changer le type d'imposition du reglage
            Call _oclaActiviteRessource.Change_Imposition_Reglage(p_intOption)

            ' None sets the duration to 0 in both the box and the record. Single copies the
            ' resource's own duration into both: a resource duration of 30 shows 30 and stores 30,
            ' then the box takes focus for editing. The technical-element types open their modal
            ' entry forms.
            Select Case p_intOption
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Aucune
                    'Modifier pour le changement de type d'imposition.
                    txt_Reglage_Impose.Valeur = 0

                    _oclaActiviteRessource.Enregistrement().DUREE_REGLAGE = 0

                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Unique
                    'Init la durée du réglage à la durée actuelle
                    txt_Reglage_Impose.Valeur = _oclaRessource.Enregistrement().DUREE_REGLAGE
                    _oclaActiviteRessource.Enregistrement().DUREE_REGLAGE = _oclaRessource.Enregistrement().DUREE_REGLAGE
                    txt_Reglage_Impose.Focus()
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_1
                    Call f_Action_Formulaire_Reglage_1_Element()
                Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_2
                    Call f_Action_Formulaire_Reglage_2_Elements()
            End Select

        End If

        Return Not blnAucunChangement
    End Function

    Private Sub f_Action_Formulaire_Reglage_1_Element()
        Dim frmSaisieReglage As frmSaisieReglage

        ' Configured with the reference quantity and the first setup element code; the two-element
        ' flag is not set.
        frmSaisieReglage = New frmSaisieReglage(_oBag, _oPlanning)
        frmSaisieReglage.Quantite_Reference = _intQuantite_Reference
        frmSaisieReglage.Code_Element_Technique_1 = _strCodeElementTechnique_Reglage_1

        ' The mode depends on the modification right; the form works on the shared setup rows.
        If _blnDroitModification Then
            Call frmSaisieReglage.Formulaire_Configurer(eModeSaisie.intModeSaisie_Modification, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteReglage)
        Else
            Call frmSaisieReglage.Formulaire_Configurer(eModeSaisie.intModeSaisie_Consultation, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteReglage)
        End If

        Call frmSaisieReglage.ShowDialog(Me)

        ' Refreshes the setup display after the modal closes, then the entry form is closed and
        ' disposed.
        Call f_Charger_Info_Machine_Compatible_Reglage()
        frmSaisieReglage.Formulaire_Fermer()
        frmSaisieReglage.Dispose()
        frmSaisieReglage = Nothing
    End Sub

    Private Sub f_Action_Formulaire_Reglage_2_Elements()
        Dim frmSaisieReglage As frmSaisieReglage

        ' The two-element flag is set and both setup element codes are passed.
        frmSaisieReglage = New frmSaisieReglage(_oBag, _oPlanning)
        frmSaisieReglage.Gestion_Deux_Elements_Techniques = True
        frmSaisieReglage.Quantite_Reference = _intQuantite_Reference
        frmSaisieReglage.Code_Element_Technique_1 = _strCodeElementTechnique_Reglage_1
        frmSaisieReglage.Code_Element_Technique_2 = _strCodeElementTechnique_Reglage_2

        If _blnDroitModification Then
            Call frmSaisieReglage.Formulaire_Configurer(eModeSaisie.intModeSaisie_Modification, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteReglage)
        Else
            Call frmSaisieReglage.Formulaire_Configurer(eModeSaisie.intModeSaisie_Consultation, _oclaActivite, _oclaRessource, _oclaActiviteRessource, _oclaActiviteRessource.ActiviteReglage)
        End If

        Call frmSaisieReglage.ShowDialog(Me)

        ' Refreshes the setup display after the modal closes, then the entry form is closed and
        ' disposed.
        Call f_Charger_Info_Machine_Compatible_Reglage()
        frmSaisieReglage.Formulaire_Fermer()
        frmSaisieReglage.Dispose()
        frmSaisieReglage = Nothing
    End Sub

#End Region

#Region " Divers "
    Private Sub f_Action_Formulaire_Detail_Ressource()
        Dim frmDetailRessource As frmDetailRessource

        'Instanciation du formulaire de détail de la ressource
        frmDetailRessource = New frmDetailRessource(_oBag, _oPlanning, Nothing, New claPaletteDP())
        Dim oNoeud As TreeNode

        'Récupère le noeud selectionné
        oNoeud = trv_Machines_Compatibles.SelectedNode

        ' Uses an exact type comparison, so only a node whose Tag is exactly a resource row opens
        ' the detail form.
        If oNoeud.Tag.GetType Is GetType(dsRessource0.RESSOURCERow) Then
            Dim ress As dsRessource0.RESSOURCERow = DirectCast(oNoeud.Tag, dsRessource0.RESSOURCERow)

            'Formulaire en lecture ou modif
            If _blnDroitModification Then
                Call frmDetailRessource.Formulaire_Configurer(eModeSaisie.intModeSaisie_Modification, ress.COD_RESSOURCE)
            Else
                Call frmDetailRessource.Formulaire_Configurer(eModeSaisie.intModeSaisie_Consultation, ress.COD_RESSOURCE)
            End If

            ' Only an OK result updates the tree: the node label takes the resource's current
            ' label, and the machine information is reloaded for that resource code.
            If frmDetailRessource.ShowDialog() = Windows.Forms.DialogResult.OK Then
                oNoeud.Text = frmDetailRessource.ClasseGestion.Enregistrement.LIB_RESSOURCE
                f_Charger_Info_Machine_Compatible(CType(oNoeud.Tag, dsRessource0.RESSOURCERow).COD_RESSOURCE)
            End If
        End If
        ' Disposed on every path, whether the dialog was shown or not.
        frmDetailRessource.Dispose()
        frmDetailRessource = Nothing
    End Sub


#End Region

End Class
