' Drives the task detail window: it shows or hides tabs by planning type, validates and saves
' through the management object ClasseGestion, and switches input controls between editable and
' read-only. Each input control writes its value into ClasseGestion when it validates, so the
' object already holds the edits before Formulaire_Saisie_Valider checks them. Saving calls the
' base class first and only then saves the quantities and resets the alert counters. Code/label
' pickers for entities and technical elements are built at run time and wired to handlers.
' f_Nouveau_Picker gives each picker its selection form and, when the user has the rights, the add
' and duplicate handlers, which read the entity number out of the picker's grid filter.
Imports DirectPlanning.DpCommonLibrary
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports NETRONIC.Débogage
Imports CalreVo.DataManager
Imports DirectPlanning.WorkLayer
Imports Nodsl.XgSoftwareComponents
Imports NETRONIC.XGantt
Imports NETRONIC.Libellés
Imports NETRONIC.Liens
Imports DirectPlanning.DpCommonLibrary.ClaTimer

Partial Public Class frmDetailTache
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

#Region "Declaration des variables"

#Region "Contrôles"
#End Region

#Region "Modes de functionnement"
    '##ModelId=49B1936C02EA
#End Region

#Region "Interface vers la classe de gestion"
#End Region

#Region "Accessibilité des sous composants"
    '##ModelId=49B1936C031C
#End Region

#Region "Classes et tables utilisées"
#End Region

#Region "Interface eventAgencementDetail"
#End Region

#Region "Interface vers les contrôles de saisie de détails"
    '##ModelId=49B1936C03B9
#End Region
#End Region

#Region "Main Form "


#Region "Objet-Acces"


#End Region

#Region "Methodes heritées du la classe de base"
    '##ModelId=49B180F10048
    Protected Overrides Sub Formulaire_Agencer()
        ' The base layout runs first, then each detail sub-control lays itself out; a sub-control
        ' that was never created (Nothing) is skipped.
        MyBase.Formulaire_Agencer()

        If Not _ctlDetailTache Is Nothing Then
            _ctlDetailTache.Control_Agencer()
        End If
        If Not _ctlDetailQuantite Is Nothing Then
            _ctlDetailQuantite.Control_Agencer()
        End If

        ' Reference and follow-up plannings show the progress tab unless the registry forces
        ' auto-planning, and follow-up also hides the technical tab. Milestone plannings hide the
        ' progress, technical and constraints tabs and show markers only when there are some. Any
        ' other planning type leaves the tabs unchanged.
        Select Case _oPlanning.Type_Planning
            Case eTypePlanning.PlanningReference
                tab_Realise.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1796", "Etat d'avancement")
                ' The registry value is negated, so it is used as a Boolean: when forced
                ' auto-planning is on, the progress tab is hidden.
                tab_Realise.Visible = Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Taches, eSousChapitreSysRegistre_General.General, eCleSysRegistre_Taches.Forcer_Auto_Planification)
            Case eTypePlanning.PlanningSuivi
                tab_Realise.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1796", "Etat d'avancement")
                tab_Realise.Visible = Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Taches, eSousChapitreSysRegistre_General.General, eCleSysRegistre_Taches.Forcer_Auto_Planification)
                tab_Technique.Visible = False
            Case eTypePlanning.PlanningJalon
                ' A positive marker count shows the markers tab; zero hides it.
                If f_GeNombreMarqueurs() > 0 Then
                    tab_Marqueurs.Visible = True
                Else
                    tab_Marqueurs.Visible = False
                End If
                tab_Realise.Visible = False
                tab_Technique.Visible = False
                tab_Contraintes.Visible = False
        End Select


    End Sub
    Protected Overrides Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Microsoft.VisualBasic.MsgBoxResult
        Dim Dico_Nouvelles_Occurences As New Dictionary(Of Integer, dsTache1.TACHERow)
        Dim blnRefaireGrille As Boolean = False
        Dim varMarqueur As dsTache1.RESSOURCE_LIEERow
        Dim DataVue As DataView
        Dim blnModification As Boolean = False

        ' The base result is checked first. No and Cancel are returned at once. Any other non-Ok
        ' result is returned without saving unless _Modif_Marqueur is set. For example, if the
        ' base returns Yes while _Modif_Marqueur is False, Yes comes back and the quantities are
        ' not saved.
        Dim iRes As MsgBoxResult = MyBase.Formulaire_Saisie_Enregistrer(p_Confirmer)
        If iRes = Microsoft.VisualBasic.MsgBoxResult.No OrElse iRes = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
            Return iRes
        ElseIf Not (iRes = Microsoft.VisualBasic.MsgBoxResult.Ok Or _Modif_Marqueur) Then
            Return iRes
        End If

        ' Quantities are saved through the planning and the management object, and only when the
        ' quantities control exists.
        If Not _ctlDetailQuantite Is Nothing Then
            _ctlDetailQuantite.Sauvegarder(_oPlanning, _oClassGestion)
        End If

        ' Both alert numbers are reset to 0 after every save that gets this far.
        ClasseGestion.Num_Alerte_Tache = 0
        ClasseGestion.Num_Alerte_Cycle = 0

        ' Milestone plannings always compute the remaining duration from the realised percentage.
        If _oPlanning.Type_Planning = eTypePlanning.PlanningJalon Then
            ClasseGestion.Methode_Calcul_Duree_Restante = eMeth_Calcul_Restant.DureeRealiseePourcent
        End If

        ' Returns Ok even when the base returned another value and only _Modif_Marqueur let the
        ' save continue.
        Return Microsoft.VisualBasic.MsgBoxResult.Ok
    End Function

    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean
        Dim eType As eTypeErreur = eTypeErreur.aucune

        ' The form data is positioned before Valider runs, so validation works on what
        ' f_Positionne_Donnees_Enregistrement has placed into the management object.
        f_Positionne_Donnees_Enregistrement()

        ' Message events are turned off only while Valider runs; both branches below turn them
        ' back on before returning.
        ClasseGestion.Active_Evenement_Message = False

        If Not ClasseGestion.Valider(eType) Then
            Select Case eType
                Case eTypeErreur.Contrainte
                Case eTypeErreur.DureeRestante
            End Select
            ClasseGestion.Active_Evenement_Message = True
            ' On failure the caller gets the text of _oClassGestion.Dernier_Message through
            ' p_strMessage, and the method returns False.
            p_strMessage = _oClassGestion.Dernier_Message
            Return False
        Else
            ClasseGestion.Active_Evenement_Message = True
            Return True
        End If

    End Function

    Protected Overrides Function Formulaire_Saisie_Enregistrer() As Boolean

        ' This parameterless overload does no work and always reports success.
        Return (True)
    End Function

#End Region

#Region "Evenements non standards"
    '##ModelId=49B1809D01A5
    Private Sub Verrouillage_Tache(ByRef sender As Object, ByVal p_blnVerrou As Boolean)

        f_Verrouiller_Tache(p_blnVerrou)

    End Sub

    '##ModelId=49CCB8080202
    Private Sub Planification_Tache(ByRef sender As Object, ByVal p_blnPlanifier As Boolean)
        Action_A_Planifier(p_blnPlanifier)
    End Sub
    ''' <summary>
    ''' Change_Code_Ressource asks ClasseGestion to accept the new resource code. If it refuses,
    ''' e.blnCancel is set so the picker rejects the change. If it accepts, the technical-element
    ''' section is rebuilt and then refilled.
    ''' </summary>
    Private Sub Change_Code_Ressource(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCancelCodeLibelle)

        Dim oAvert As frmAvertissementTache
        Dim blnMarqueurs(-1) As Boolean
        Dim eRetour As System.Windows.Forms.DialogResult
        oAvert = New frmAvertissementTache(_oBag, _oPlanning)

        ' The True and 7 arguments are passed to ChangeCodeRessource as they stand.
        If Not ClasseGestion.ChangeCodeRessource(e.Code, True, 7) Then
            e.blnCancel = True
        Else
            ' The section is initialised before its data is positioned, because the positioning
            ' step fills the controls that the initialisation has just built.
            Formulaire_Initialise_ElementTechnique(False)
            f_Positionne_Donnees_Formulaire_Elements_Technique()
        End If
    End Sub
    Private Sub Change_Code_Activite(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCancelCodeLibelle)

        Dim oAvert As frmAvertissementTache
        Dim blnMarqueurs(-1) As Boolean
        Dim eRetour As System.Windows.Forms.DialogResult
        oAvert = New frmAvertissementTache(_oBag, _oPlanning)

        ' A refusal from ChangeCodeActivite cancels the code change in the picker; on acceptance
        ' nothing else is refreshed here.
        If Not ClasseGestion.ChangeCodeActivite(e.Code) Then
            e.blnCancel = True
        End If
    End Sub
#End Region

#End Region

#Region "Gestion Menu Contextuel"
#End Region

#Region "Methodes appelées par les evènements Non Standards"
    '##ModelId=49CCB899027E
    Private Sub Action_A_Planifier(ByVal p_blnPlanifier As Boolean)

    End Sub

    '##ModelId=49CCB8570202
    Private Sub f_Verrouiller_Tache(ByVal p_blnVerrou As Boolean)

        ' The same lock flag is passed to each section in turn. The information, alerts and notes
        ' sections work out read-only from the input mode and access rights rather than from
        ' p_blnVerrou.
        f_Verouillage_General(p_blnVerrou)
        f_Verouillage_Information(p_blnVerrou)
        f_Verouillage_Quantites(p_blnVerrou)
        f_Verouillage_Element_Technique(p_blnVerrou)
        f_Verouillage_Alertes(p_blnVerrou)
        f_Verouillage_Contraintes(p_blnVerrou)
        f_Verouillage_Information(p_blnVerrou)
        f_Verouillage_Notes(p_blnVerrou)
    End Sub
    Private Sub f_Verouillage_General(ByVal p_blnVerrou As Boolean)
        Dim oControl As Control

        ' GetType Is compares the exact runtime type, so only controls that are exactly
        ' VsCodeLibellePicker are locked; labels, lines and subclasses are left as they are.
        For Each oControl In flp_Parametres.Controls
            If oControl.GetType Is GetType(CalreVo.Controls.VsCodeLibellePicker) Then
                CType(oControl, CalreVo.Controls.VsCodeLibellePicker).ReadOnly = p_blnVerrou
            End If
        Next

    End Sub
    Private Sub f_Verouillage_Information(ByVal p_blnVerrou As Boolean)
        Dim oControl As Control

        For Each oControl In flp_Entites.Controls
            If oControl.GetType Is GetType(CalreVo.Controls.VsCodeLibellePicker) Then
                ' The task-level picker ENTITE_TACHE is skipped, so it keeps its own read-only
                ' state.
                If oControl.Name <> "ENTITE_TACHE" Then
                    ' The comparison binds tighter than And, so this reads (_ModeSaisie =
                    ' Consultation) And restricted access. The picker is read-only only when both
                    ' are true.
                    CType(oControl, CalreVo.Controls.VsCodeLibellePicker).ReadOnly = _ModeSaisie = eModeSaisie.Consultation And _oPlanning.Utilisateur_Courant.Test_Acces_Restreint
                End If
            End If
        Next

    End Sub
    Private Sub f_Verouillage_Quantites(ByVal p_blnVerrou As Boolean)

    End Sub
    Private Sub f_Verouillage_Element_Technique(ByVal p_blnVerrou As Boolean)
        Dim oControl As Control

        ' Same rule as the general panel: exact VsCodeLibellePicker controls in the
        ' technical-element panel follow p_blnVerrou.
        For Each oControl In flp_Elements_Technique.Controls
            If oControl.GetType Is GetType(CalreVo.Controls.VsCodeLibellePicker) Then
                CType(oControl, CalreVo.Controls.VsCodeLibellePicker).ReadOnly = p_blnVerrou
            End If
        Next

    End Sub
    Private Sub f_Verouillage_Alertes(ByVal p_blnVerrou As Boolean)

        ' The manual alert text stays editable in consultation mode when the user has restricted
        ' access, is read-only in consultation mode otherwise, and is editable in every other
        ' mode. These checks read _oPlanning.ModeSaisie, not _ModeSaisie.
        If _oPlanning.ModeSaisie = eModeSaisie.Consultation And _oPlanning.Utilisateur_Courant.Test_Acces_Restreint Then
            txt_Alerte_Manuelle.ReadOnly = False
        ElseIf _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
            txt_Alerte_Manuelle.ReadOnly = True
        Else
            txt_Alerte_Manuelle.ReadOnly = False
        End If
        ' The alert comment is read-only exactly when the planning is in consultation mode,
        ' whatever the access rights.
        txt_Com_Alerte_Manuelle.ReadOnly = _oPlanning.ModeSaisie = eModeSaisie.Consultation

    End Sub
    Private Sub f_Verouillage_Contraintes(ByVal p_blnVerrou As Boolean)

        ' Each date box is read-only when the lock is on or when its checkbox is unchecked. For
        ' example, with p_blnVerrou False and the start box unchecked, the checkbox stays editable
        ' but the date does not.
        chk_Contrainte_Debut_Manuelle.ReadOnly = p_blnVerrou
        dte_Contrainte_Debut_Manuelle.ReadOnly = p_blnVerrou Or Not chk_Contrainte_Debut_Manuelle.Checked
        chk_Contrainte_Fin_Manuelle.ReadOnly = p_blnVerrou
        dte_Contrainte_Fin_Manuelle.ReadOnly = p_blnVerrou Or Not chk_Contrainte_Fin_Manuelle.Checked

    End Sub
    Private Sub f_Verouillage_Notes(ByVal p_blnVerrou As Boolean)
        ' Notes are read-only in consultation mode or under restricted modification; in every
        ' other case they can be edited.
        If _ModeSaisie = eModeSaisie.Consultation Or _blnModificationRestreinte Then
            pad_Memo.ReadOnly = True
        Else
            pad_Memo.ReadOnly = False
        End If
    End Sub

    '##ModelId=49CCB900017C
    Private Sub ctl_Onglets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctl_Onglets.SelectedIndexChanged
        If Me.ctl_Onglets.SelectedTab IsNot Nothing Then
            ' The selected tab's Tag is stored as the user's preference under the task detail
            ' window key.
            _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.FenetresDetail, eSousChapitreSysRegistreUtilisateur.DetailsOccurrence, eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.Onglet_Detail_Tache, ctl_Onglets.SelectedTab.Tag)

            If Me.ctl_Onglets.SelectedTab Is Me.tab_Notes Then
                ' On the notes tab the memo gets focus and the caret is placed at the end of the
                ' existing text.
                pad_Memo.Select()
                pad_Memo.Focus()
                pad_Memo.VsRichTextBox1.SelectionStart = pad_Memo.BoxText.Length
            End If
        End If
    End Sub

    Private Sub chk_Contrainte_Debut_Manuelle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Contrainte_Debut_Manuelle.CheckedChanged
        ' Changes are ignored until _FormulaireCharge is set and while _blnActionEnCours is set,
        ' so checkbox changes made in those states do not reach ClasseGestion.
        If Not _FormulaireCharge Then
            Exit Sub
        End If

        If _blnActionEnCours Then
            Exit Sub
        End If

        ' In consultation mode without restricted modification the date stays read-only. Otherwise
        ' the date is editable only while the box is checked.
        If _oPlanning.ModeSaisie = eModeSaisie.Consultation And Not _blnModificationRestreinte Then
            dte_Contrainte_Debut_Manuelle.ReadOnly = True
        Else
            dte_Contrainte_Debut_Manuelle.ReadOnly = Not chk_Contrainte_Debut_Manuelle.Checked
        End If

        ' Unchecking clears the constraint to Date.MinValue. Checking sets it to the task start
        ' day at midnight plus the registry delay in minutes. For example, a start at 14:30 with a
        ' delay of 480 gives 08:00 on that day.
        If Not chk_Contrainte_Debut_Manuelle.Checked Then
            ClasseGestion.Date_Debut_Plus_Tot_Saisie = Date.MinValue
        Else
            Dim d As Date = ClasseGestion.Date_Debut_Tache.Date
            ClasseGestion.Date_Debut_Plus_Tot_Saisie = d.AddMinutes(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Taches, eSousChapitreSysRegistre_General.General, eCleSysRegistre_Taches.Delai_Fin_Journee))
        End If
    End Sub

    '##ModelId=49CCB914033C
    Private Sub chk_Contrainte_Fin_Manuelle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Contrainte_Fin_Manuelle.CheckedChanged

        If Not _FormulaireCharge Then
            Exit Sub
        End If

        If _blnActionEnCours Then
            Exit Sub
        End If

        If _oPlanning.ModeSaisie = eModeSaisie.Consultation And Not _blnModificationRestreinte Then
            dte_Contrainte_Fin_Manuelle.ReadOnly = True
        Else
            dte_Contrainte_Fin_Manuelle.ReadOnly = Not chk_Contrainte_Fin_Manuelle.Checked
        End If

        ' Same scheme for the latest end, using the task end day and the
        ' Decalage_Contrainte_Tardive minutes. For example, an offset of 1080 gives 18:00 on the
        ' end day.
        If Not chk_Contrainte_Fin_Manuelle.Checked Then
            ClasseGestion.Date_Fin_Plus_Tard_Saisie = Date.MinValue
        Else
            Dim d As Date = ClasseGestion.Date_Fin_Tache.Date
            ClasseGestion.Date_Fin_Plus_Tard_Saisie = d.AddMinutes(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Taches, eSousChapitreSysRegistre_General.General, eCleSysRegistre_Taches.Decalage_Contrainte_Tardive))
        End If

    End Sub

    '##ModelId=49CCB92602CE
    Private Sub dte_Contrainte_Debut_Manuelle_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dte_Contrainte_Debut_Manuelle.Validated
        ' A date left at the control's MinDate counts as no constraint and is stored as
        ' Date.MinValue. Any other date replaces the value that the checkbox handler computed.
        If dte_Contrainte_Debut_Manuelle.BoxDate.CompareTo(dte_Contrainte_Debut_Manuelle.MinDate) = 0 Then
            ClasseGestion.Date_Debut_Plus_Tot_Saisie = Date.MinValue
        Else
            ClasseGestion.Date_Debut_Plus_Tot_Saisie = dte_Contrainte_Debut_Manuelle.BoxDate
        End If
    End Sub

    '##ModelId=49CCB930006A
    Private Sub dte_Contrainte_Fin_Manuelle_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dte_Contrainte_Fin_Manuelle.Validated
        If dte_Contrainte_Fin_Manuelle.BoxDate.CompareTo(dte_Contrainte_Fin_Manuelle.MinDate) = 0 Then
            ClasseGestion.Date_Fin_Plus_Tard_Saisie = Date.MinValue
        Else
            ClasseGestion.Date_Fin_Plus_Tard_Saisie = dte_Contrainte_Fin_Manuelle.BoxDate
        End If
    End Sub

    '##ModelId=49CCB93D02C3
    Private Sub pad_memo_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pad_Memo.Validated
        ' Emptiness is tested on the plain text, but the RTF is what gets stored. Whitespace-only
        ' notes are cleared both in ClasseGestion and in the box.
        If pad_Memo.BoxText.Trim.Length > 0 Then
            ClasseGestion.Notes = pad_Memo.BoxRtf
        Else
            ClasseGestion.Notes = String.Empty
            pad_Memo.BoxText = String.Empty
        End If
    End Sub

    '##ModelId=49CCB94E038F
    Private Sub txt_Alerte_Manuelle_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Alerte_Manuelle.Validated
        ' The manual alert label is stored as plain text, while the alert comment below is stored
        ' as RTF.
        ClasseGestion.Lib_Alerte_Manuelle = txt_Alerte_Manuelle.BoxText
    End Sub

    '##ModelId=49CCB95C028A
    Private Sub txt_Com_Alerte_Manuelle_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Com_Alerte_Manuelle.Validated
        ' Same rule as the memo: blank comment text clears both the stored value and the box, and
        ' anything else is stored with its RTF formatting.
        If txt_Com_Alerte_Manuelle.BoxText.Trim.Length > 0 Then
            ClasseGestion.Lib_Alerte_Commentaire = txt_Com_Alerte_Manuelle.BoxRtf
        Else
            ClasseGestion.Lib_Alerte_Commentaire = String.Empty
            txt_Com_Alerte_Manuelle.BoxText = String.Empty
        End If
    End Sub

#Region "Controles Pickers"
    '##ModelId=49CCB988005D
    Private Sub f_Nouveau_Picker(ByRef sender As Object, ByVal e As System.EventArgs)
        ' Raised when a picker needs its selection form. A new frmPickerCodeLib is created each
        ' time and seeded with the picker's current code, so handlers added below attach to that
        ' fresh form only.
        Dim lblPicker As VsCodeLibellePicker
        lblPicker = CType(sender, VsCodeLibellePicker)
        CType(sender, VsCodeLibellePicker).Picker = New frmPickerCodeLib(_oBag)
        CType(sender, VsCodeLibellePicker).Picker.Code_Initial = CType(sender, VsCodeLibellePicker).GetCode()

        ' Not binds after the comparison, and And before Or/OrElse. This is true when the user has
        ' occurrence-modification access, or is a central-organisation administrator outside
        ' consultation mode, or _blnModificationRestreinte is set.
        If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.ModificationOccurrence) OrElse
           _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Administrateur_DirectPlanning_OrganisationCentrale) And Not _ModeSaisie = eModeSaisie.Consultation Or _blnModificationRestreinte Then
            ' Only pickers named ENTITE_ or TECHNIQUE_ allow adding and duplicating. ENTITE_TACHE
            ' never reaches this method, because f_Ajoute_Picker_Tache does not wire
            ' NouveauCodeLibellePicker.
            If lblPicker.Name.StartsWith("ENTITE_") OrElse lblPicker.Name.StartsWith("TECHNIQUE_") Then
                CType(sender, VsCodeLibellePicker).Picker.Autorise_Ajout = True
                AddHandler CType(sender, VsCodeLibellePicker).Picker.Ajoute_Element, AddressOf f_Ajoute_Element_Picker
                AddHandler CType(sender, VsCodeLibellePicker).Picker.Duplique_Element, AddressOf f_Duplique_Element_Picker
            End If
        End If


    End Sub
    '##ModelId=49CCB98F0297
    Private Sub f_Ajoute_Element_Picker(ByRef sender As Object, ByRef e As System.EventArgs)
        Dim NumEntite As String
        Dim strCode, strLibelle As String

        Dim mypicker As frmPickerCodeLib = CType(sender, frmPickerCodeLib)
        strCode = String.Empty
        strLibelle = String.Empty
        ' The entity number is read from FiltreGrille after "NUM_ENTITE =", starting 13 characters
        ' past the match, which skips the 12-character pattern and one space. At least 15
        ' characters from the match gives two digits, exactly 14 gives one, and anything shorter
        ' gives "zz". For example, "NUM_ENTITE = 3" yields "3".
        If mypicker.Nom_DataTable = "ENTITE" Then
            Dim iDebCodeActivite As Integer = mypicker.FiltreGrille.IndexOf("NUM_ENTITE =")
            If iDebCodeActivite >= 0 Then
                If mypicker.FiltreGrille.Length >= iDebCodeActivite + 15 Then
                    NumEntite = mypicker.FiltreGrille.Substring(iDebCodeActivite + 13, 2)
                ElseIf mypicker.FiltreGrille.Length = iDebCodeActivite + 14 Then
                    NumEntite = mypicker.FiltreGrille.Substring(iDebCodeActivite + 13, 1)
                Else
                    NumEntite = "zz"
                End If
                ' Only a numeric number opens the new-entity dialog. When the dialog returns True,
                ' strCode and strLibelle are handed to the picker through Nouvel_Element.
                If IsNumeric(NumEntite) Then
                    If f_Affiche_Nouvelle_Entite(strCode, strLibelle, NumEntite) Then
                        mypicker.Nouvel_Element(strCode, strLibelle)
                    End If
                End If
            End If
        ElseIf mypicker.Nom_DataTable = "ELEMENT_TECHNIQUE" Then
            ' This uses the same scheme with offset 24 after "NUM_ELEMENT_TECHNIQUE =": two
            ' characters when at least 26 follow the match start, one when exactly 25, otherwise
            ' "zz", so nothing is added.
            Dim iDebCodeActivite As Integer = mypicker.FiltreGrille.IndexOf("NUM_ELEMENT_TECHNIQUE =")
            If iDebCodeActivite >= 0 Then
                If mypicker.FiltreGrille.Length >= iDebCodeActivite + 26 Then
                    NumEntite = mypicker.FiltreGrille.Substring(iDebCodeActivite + 24, 2)
                ElseIf mypicker.FiltreGrille.Length = iDebCodeActivite + 25 Then
                    NumEntite = mypicker.FiltreGrille.Substring(iDebCodeActivite + 24, 1)
                Else
                    NumEntite = "zz"
                End If
                If IsNumeric(NumEntite) Then
                    If f_Affiche_Nouvel_Element_Technique(strCode, strLibelle, NumEntite) Then
                        mypicker.Nouvel_Element(strCode, strLibelle)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub f_Duplique_Element_Picker(ByRef sender As Object, ByRef e As CalreVo.Controls.CodeEventArg)
        Dim NumEntite As String
        Dim strCode, strLibelle As String

        Dim mypicker As frmPickerCodeLib = CType(sender, frmPickerCodeLib)
        ' Duplication starts from the code being duplicated (e.Code) and an empty label. The
        ' number is parsed as in f_Ajoute_Element_Picker, and only the ENTITE table has a branch
        ' here.
        strCode = e.Code
        strLibelle = String.Empty
        If mypicker.Nom_DataTable = "ENTITE" Then
            Dim iDebCodeActivite As Integer = mypicker.FiltreGrille.IndexOf("NUM_ENTITE =")
            If iDebCodeActivite >= 0 Then
                If mypicker.FiltreGrille.Length >= iDebCodeActivite + 15 Then
                    NumEntite = mypicker.FiltreGrille.Substring(iDebCodeActivite + 13, 2)

                ElseIf mypicker.FiltreGrille.Length = iDebCodeActivite + 14 Then
                    NumEntite = mypicker.FiltreGrille.Substring(iDebCodeActivite + 13, 1)
                Else
                    NumEntite = "zz"
                End If
                If IsNumeric(NumEntite) Then
                    If f_Duplique_Nouvelle_Entite(strCode, strLibelle, NumEntite) Then
                        mypicker.Nouvel_Element(strCode, strLibelle)
                    End If
                End If
            End If
        End If
    End Sub
#End Region


#Region "f_Initialise_..."
    '##ModelId=49CCB99A015A
    Private Sub Formulaire_Initialise_Entite()
        ' The entity configuration is opened read-only. The task-level picker is added first, and
        ' only when some task entity label is set in the registry.
        Dim claEntite As claAppGestionConfigEntite
        claEntite = New claAppGestionConfigEntite(_oBag, _oPlanning)
        claEntite.Lecture_Seule = True
        If f_Test_Parametres_taches() Then
            f_Ajoute_Picker_Tache()
        End If

        ' Entity slots 1 to 10 are each loaded, and a picker is added only when the slot loads and
        ' has a non-blank label. Decharger runs after every attempt, whether Charger succeeded or
        ' not.
        For i As Integer = 1 To 10
            If claEntite.Charger(i) AndAlso claEntite.Enregistrement.LABEL_ENTITE.Trim.Length > 0 Then
                f_Ajoute_Picker_Entite(i, claEntite)
            End If
            claEntite.Decharger()
        Next
    End Sub
    Private Function f_Test_Parametres_taches() As Boolean
        Dim iCle As eCleSysRegistre_Taches
        Dim iCleDebut As eCleSysRegistre_Taches
        Dim iCleFin As eCleSysRegistre_Taches
        Dim strValeur As String
        iCleDebut = eCleSysRegistre_Taches.Libelle_Entite_Tache
        ' Ten consecutive registry keys are read, starting at Libelle_Entite_Tache (enum value
        ' plus 0 to 9). The first non-blank value returns True, so this relies on those keys being
        ' contiguous in the enum.
        For j As Integer = 0 To 9
            iCle = iCleDebut + j
            strValeur = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Taches, eSousChapitreSysRegistre_General.General, iCle)
            If strValeur.Trim.Length > 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    '##ModelId=49CCB9A400AA
    Private Sub f_Ajoute_Picker_Element_Technique(ByVal p_NumTechnique As Integer, ByRef p_claTechnique As claAppGestionConfigElementTechnique)
        Dim NewPick As CalreVo.Controls.VsCodeLibellePicker
        NewPick = New CalreVo.Controls.VsCodeLibellePicker

        ' The picker reads ELEMENT_TECHNIQUE. Its name TECHNIQUE_n is what f_Nouveau_Picker checks
        ' to allow adding, and its Tag holds the technical-element number.
        NewPick.Source = _oPlanning.dsElementTechnique
        NewPick.Table = "ELEMENT_TECHNIQUE"
        NewPick.Name = "TECHNIQUE_" & p_NumTechnique
        NewPick.TitrePicker = _oBag.Local.GetText(My.Resources.ID_RES, "_#1569", "Liste de sélection de '%1'", p_claTechnique.Enregistrement.LABEL_ELEMENT_TECHNIQUE)
        NewPick.Colonne_Code = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.COD_ELEMENT_TECHNIQUEColumn.ColumnName
        NewPick.Colonne_Libelle = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.LIB_ELEMENT_TECHNIQUEColumn.ColumnName
        NewPick.Code_Localisation = ""
        NewPick.Tag = p_NumTechnique

        NewPick.Affiche_Couleur = True

        NewPick.AutoCheck = True
        NewPick.RbtnVisible = True
        NewPick.LbtnVisible = True


        AddHandler NewPick.Affiche_Code, AddressOf f_Affiche_Code_Element_Technique

        AddHandler NewPick.GotFocus, AddressOf f_Element_Technique_GotFocus
        AddHandler NewPick.Changement_Code, AddressOf f_Changement_Code_Element_Technique
        AddHandler NewPick.Demande_Filtrage, AddressOf f_Demande_Filtrage_Element_Technique
        AddHandler NewPick.Selection, AddressOf f_Selection_Element_Technique
        AddHandler NewPick.NouveauCodeLibellePicker, AddressOf f_Nouveau_Picker


        ' The permanent filter limits the picker to rows whose NUM_ELEMENT_TECHNIQUE equals this
        ' element number.
        NewPick.Filtre_Permanent = _oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & SqlTools.PrepareString(p_NumTechnique)


        NewPick.Visible = True
        NewPick.Height = 21
        NewPick.BoxLeft = 180
        ' Technical pickers take half the panel width, while entity pickers take the full width
        ' minus one pixel.
        NewPick.Width = flp_Elements_Technique.Width / 2

        flp_Elements_Technique.Controls.Add(NewPick)

        NewPick.Label_Texte = p_claTechnique.Enregistrement.LABEL_ELEMENT_TECHNIQUE
        NewPick.Selectionnable = False
        NewPick.LibelleSeul = False


    End Sub
    Private Sub f_Ajoute_Picker_Tache()
        Dim NewPick As CalreVo.Controls.VsCodeLibellePicker
        NewPick = New CalreVo.Controls.VsCodeLibellePicker
        ' The task picker gets only a Selection handler, Tag 0 and no code/label columns, and it
        ' shows the label alone (LibelleSeul True).
        NewPick.PerformLayout()
        NewPick.Source = _oPlanning.dsEntite
        NewPick.Table = "ENTITE"
        NewPick.Name = "ENTITE_TACHE"
        NewPick.Code_Localisation = ""
        NewPick.Tag = 0
        If NewPick.Name = "ENTITE_TACHE" Then
            AddHandler NewPick.Selection, AddressOf f_Selection_Entite
        End If

        NewPick.Visible = True
        NewPick.Height = 20
        NewPick.Width = flp_Entites.Width - 1

        flp_Entites.Controls.Add(NewPick)
        ' The flow break keeps each picker on its own row of the entity panel.
        flp_Entites.SetFlowBreak(NewPick, True)

        NewPick.Selectionnable = True
        NewPick.LibelleSeul = True
        NewPick.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1810", "Informations sur cette tâche")
    End Sub
    '##ModelId=49CCB9A40137
    Private Sub f_Ajoute_Picker_Entite(ByVal p_NumEntite As Integer, ByRef p_claEntite As claAppGestionConfigEntite)
        Dim NewPick As CalreVo.Controls.VsCodeLibellePicker
        NewPick = New CalreVo.Controls.VsCodeLibellePicker
        ' The entity picker is named ENTITE_n, tagged with n, and has all its handlers wired,
        ' including the add/duplicate path through f_Nouveau_Picker.
        NewPick.PerformLayout()
        NewPick.Source = _oPlanning.dsEntite
        NewPick.Table = "ENTITE"
        NewPick.Name = "ENTITE_" & p_NumEntite
        NewPick.TitrePicker = _oBag.Local.GetText(My.Resources.ID_RES, "_#1569", "Liste de sélection de '%1'", p_claEntite.Enregistrement.LABEL_ENTITE)
        NewPick.Colonne_Code = _oPlanning.dsEntite.ENTITE.COD_ENTITEColumn.ColumnName
        NewPick.Colonne_Libelle = _oPlanning.dsEntite.ENTITE.LIB_ENTITEColumn.ColumnName
        NewPick.Code_Localisation = ""
        NewPick.Tag = p_NumEntite

        NewPick.AutoCheck = True
        NewPick.RbtnVisible = True
        NewPick.LbtnVisible = True

        AddHandler NewPick.Affiche_Code, AddressOf f_Affiche_Code_Entite

        AddHandler NewPick.GotFocus, AddressOf f_Entite_GotFocus
        AddHandler NewPick.Changement_Code, AddressOf f_Changement_Code_Entite
        AddHandler NewPick.Demande_Filtrage, AddressOf f_Demande_Filtrage_Entite
        AddHandler NewPick.Selection, AddressOf f_Selection_Entite
        AddHandler NewPick.NouveauCodeLibellePicker, AddressOf f_Nouveau_Picker

        ' The permanent filter shows only the rows of entity number n, such as NUM_ENTITE = n in
        ' the shared dsEntite table.
        NewPick.Filtre_Permanent = _oPlanning.dsEntite.ENTITE.NUM_ENTITEColumn.ColumnName & " = " & SqlTools.PrepareString(p_NumEntite)


        NewPick.Visible = True
        NewPick.Height = 21
        NewPick.BoxLeft = 180
        NewPick.Width = flp_Entites.Width - 1

        flp_Entites.Controls.Add(NewPick)
        flp_Entites.SetFlowBreak(NewPick, True)

        NewPick.Label_Texte = p_claEntite.Enregistrement.LABEL_ENTITE
        NewPick.Selectionnable = True
        NewPick.LibelleSeul = False
    End Sub

    '##ModelId=49CCB9AD028A
    Private Sub f_Ajoute_Line_Parametres(ByVal p_strTitre As String)
        Dim myLine As VsLine

        ' A titled horizontal separator is added to the parameters panel, 15 pixels narrower than
        ' the panel. The flow break makes the next control start on a new row.
        myLine = New CalreVo.Controls.VSLine
        myLine.Orientation = Orientation.Horizontal
        myLine.ForeColor = System.Drawing.Color.FromArgb(&HFF6495ED)
        myLine.Style = 1
        myLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        myLine.Text = p_strTitre
        myLine.Width = flp_Parametres.Width - 15
        myLine.Height = 15

        flp_Parametres.Controls.Add(myLine)

        flp_Parametres.SetFlowBreak(myLine, True)
    End Sub
#End Region
#End Region

End Class
