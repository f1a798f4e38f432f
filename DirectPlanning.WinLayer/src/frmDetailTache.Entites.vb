' Builds and drives the entity and technical-element tabs of the task detail form. Pickers in
' flp_Entites let the user select the task itself (number 0) or one of its linked entities, and
' the configurable extra fields of that selection are rendered as ctlSaisieZoneParametrable
' controls in flp_Parametres. The shared field _intSelectionCourante records what is shown, and
' Change_Valeur_Parametre uses it to send an edited value either to the task's management class or
' to an entity record that is validated and saved. Every rebuild of a panel detaches the old
' handlers, clears the controls, then adds new ones. Entity creation and duplication open
' frmDetailEntite modally, with a forced link taken from the nearest lower linked level.
Imports CalreVo.DirectPlanning.Kernel
Imports CalreVo.DirectPlanning.Gantt
Imports CalreVo.Ordonnanceur.Kernel
Imports CalreVo.DirectPlanning.AppData
Imports CalreVo.DirectPlanning.AppData.Kernel
Imports CalreVo.DirectPlanning.AppData.Kernel.constantes
Imports CalreVo.DirectPlanning.AppData.enumerations
Imports DirectPlanning.WinLayer.Controls
Imports CalreVo.Controls
Imports CalreVo.Kernel

Partial Public Class frmDetailTache
  Inherits frmAdvDetailRoot

  'Private Variables

#Region "Gestion onglet Entites"

  ''' <summary>
  ''' Shows the task's ten configurable fields. For loop index i (0 to 9), the label comes from
  ''' registry key i, the type from key 13 + i and the value from task slot i + 1. For example, i =
  ''' 2 reads label key 2, type key 15 and value slot 3. Fields whose label is blank are skipped.
  ''' </summary>
  Private Sub f_Tache_Affiche_Informations()
    Dim lngEnum1, lngEnum2 As eCleSysRegistre_Taches
    Dim eTypeParam As eNumTypeZone
    Dim strLabel, strValeurParam As String

    ' ***** Suppression des handler existants ********'
    f_RemoveHandler("Parametres")
    ' Clearing comes after handler removal, because f_RemoveHandler walks the panel's current
    ' controls and would find none once they are cleared.
    flp_Parametres.Controls.Clear()
    f_Ajoute_Line_Parametres(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1811", "Informations complémentaires sur cette tâche"))
    For lngIndex As Integer = 0 To 9
      lngEnum1 = 0 + lngIndex
      lngEnum2 = 13 + lngIndex
      strLabel = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.PARAMETRAGE_ENTITE,
                                                            eSousChapitreSysRegistre_General.ENTITE_TACHE,
                                                            lngEnum1)
      eTypeParam = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.PARAMETRAGE_ENTITE,
                                                              eSousChapitreSysRegistre_General.ENTITE_TACHE,
                                                              lngEnum2)
      ' Slots are numbered from 1, and the same number becomes the control's Numero_Zone, which
      ' Change_Valeur_Parametre uses to write the value back when the task is selected.
      strValeurParam = ClasseGestion.get_Valeur_Parametrable(1 + lngIndex)
      If strLabel.Trim.Length > 0 Then
        ' The last argument is the read-only flag. It is True when the planning's ModeSaisie is
        ' NormalConsultation and _blnModificationRestreinte is False.
        f_Ajoute_Parametre(1 + lngIndex, strLabel, eTypeParam, strValeurParam, ((_oPlanning.ModeSaisie = eModeSaisie.NormalConsultation) And (_blnModificationRestreinte = False)))
      End If
    Next
  End Sub

  ''' <summary>
  ''' Propagates a code change on entity level p_intnumEntite to the task's lower levels. For each
  ''' level with an ENTITE_n picker, the linked code stored on the chosen entity is copied to the
  ''' task. If there is no linked code, the level is cleared when it is the target level or its link
  ''' flag is set. The target level then receives the chosen code, and the function returns True.
  ''' Example: level 3 set to X, X linked to A at level 1, no level-2 code but FLAG_LIAISON_ENTITE_2
  ''' true: level 1 becomes A, level 2 empty, level 3 X.
  ''' </summary>
  Private Function f_Positionne_Entites(ByVal p_intnumEntite As Integer, ByVal p_strCodeEntite As String) As Boolean
    Dim oGestionEntite As claAppGestionEntite
    Dim oGestionEntiteLiee As claAppGestionEntite
    Dim oGestionConfigEntite As claAppGestionConfigEntite
    Dim pckPicker As VsCodeLibellePicker

    ' Création de la classe de Gestion de l'entité demandée
    oGestionEntite = New claAppGestionEntite(_oBag, _oPlanning)
    ' A second instance lets the linked entity be loaded while the main entity stays loaded.
    oGestionEntiteLiee = New claAppGestionEntite(_oBag, _oPlanning)
    ' Création de la classe de Gestion de la configuration de toutes les entites
    oGestionConfigEntite = New claAppGestionConfigEntite(_oBag, _oPlanning)
    oGestionConfigEntite.Lecture_Seule = True

    ' pour toutes les entites liées 
    For lngIndex As Integer = 1 To p_intnumEntite
      ' on peut charger, c'est-à-dire que l'entite existe et qu'il n'y a pas d'autre personnes dessus 
      If oGestionEntite.Charger(p_intnumEntite, p_strCodeEntite) Then
        ' on charge la configuratoin de l'entite parce que l'on ne va utiliser que les champs liaisons
        oGestionConfigEntite.Charger(p_intnumEntite)
        ' CType on a missing picker yields Nothing, which is why the next line checks it before
        ' use.
        pckPicker = CType(flp_Entites.Controls.Item("ENTITE_" & lngIndex), VsCodeLibellePicker)

        If pckPicker IsNot Nothing Then
          'Position des entités a partir de la tache en cours de modification ( 1 seul sens ) 
          If oGestionEntite.Code_Entite_Liee(lngIndex).Trim.Length > 0 Then
            If oGestionEntiteLiee.Charger(lngIndex, oGestionEntite.Code_Entite_Liee(lngIndex)) Then
              ClasseGestion.ChangeEntite(lngIndex, oGestionEntiteLiee.Enregistrement.COD_ENTITE)
            End If
            ' Unloading runs whether or not the linked entity loaded, so the instance is free for
            ' the next level.
            oGestionEntiteLiee.Decharger()
          ElseIf lngIndex = p_intnumEntite OrElse CBool(oGestionConfigEntite.Enregistrement("FLAG_LIAISON_ENTITE_" & lngIndex)) Then
            ClasseGestion.ChangeEntite(lngIndex, String.Empty)
          End If
        End If
        ' Both instances are unloaded on each pass so the next Charger call starts from an empty
        ' record.
        oGestionConfigEntite.Decharger()
      End If
      oGestionEntite.Decharger()
    Next

    ' This runs after the loop so the chosen code wins over any clearing done above for the same
    ' level.
    ClasseGestion.ChangeEntite(p_intnumEntite, p_strCodeEntite)
    Return True
  End Function

  ''' <summary>
  ''' Affichage des informations paramétrées complémentaire d'une entite
  ''' </summary>
  ''' <param name="p_intNumEntite">Numéro de l'entite</param>
  ''' <param name="p_blnReadOnly">Mode lecture seule</param>
  Private Sub f_Entite_Affiche_Informations(ByVal p_intNumEntite As Integer, ByVal p_blnReadOnly As Boolean)
    Dim strLabel As String
    Dim CodeEntite As String
    Dim eTypeParam As eNumTypeZone
    Dim strValeurParam As String
    Dim oGestionConfigEntite As claAppGestionConfigEntite
    Dim oGestionEntite As claAppGestionEntite

    ' ***** Suppression des handler existants ********'
    oGestionConfigEntite = New claAppGestionConfigEntite(_oBag, _oPlanning)
    oGestionEntite = New claAppGestionEntite(_oBag, _oPlanning)
    oGestionConfigEntite.Lecture_Seule = True
    f_RemoveHandler("Parametres")
    flp_Parametres.Controls.Clear()
    ' If the config does not load or the entity has no label, the panel stays empty after the
    ' clear.
    If oGestionConfigEntite.Charger(p_intNumEntite) Then
      If oGestionConfigEntite.Enregistrement.LABEL_ENTITE.Trim.Length > 0 Then

        f_Ajoute_Line_Parametres(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1812", "Informations complémentaires sur cette entité : %1", New String() {oGestionConfigEntite.Enregistrement.LABEL_ENTITE}))
        ' The code comes from the task's current value for this level, not from the picker text.
        CodeEntite = ClasseGestion.get_Code_Entite(p_intNumEntite)

        If oGestionEntite.Charger(p_intNumEntite, CodeEntite) Then
          ' Entity fields are numbered 1 to 10 directly, unlike the task loop, which offsets a
          ' 0-based index.
          For lngIndex As Integer = 1 To 10
            strLabel = oGestionConfigEntite.Enregistrement.LABEL_PARAM(lngIndex)
            eTypeParam = oGestionConfigEntite.Enregistrement.TYPE_PARAM(lngIndex)
            strValeurParam = oGestionEntite.Enregistrement.DONNEE_PARAM(lngIndex)
            If strLabel.Trim.Length > 0 Then
              f_Ajoute_Parametre(lngIndex, strLabel, eTypeParam, strValeurParam, p_blnReadOnly)
            End If
          Next
        End If
        ' The entity is unloaded even when Charger failed. The config is unloaded one level out
        ' for the same reason.
        oGestionEntite.Decharger()
      End If
    End If
    oGestionConfigEntite.Decharger()
  End Sub

  ''' <summary>
  ''' Ajout d'un contrôle de type ctlSaisieZoneParametrable au panneau flp_Parametres pour afficher un paramètre composant les informations complémentaires d'une entité
  ''' </summary>
  ''' <param name="p_intNumParam">Numéro du paramètre à ajouter</param>
  ''' <param name="p_strLabel">Libellé du paramètre à afficher</param>
  ''' <param name="p_eType">Type (Texte , Numérique, Date ...) du paramètre</param>
  ''' <param name="p_strValeur">Valeur propre au paramère </param>
  ''' <param name="p_blnReadOnly">Mode lecture seule</param>
  Private Sub f_Ajoute_Parametre(ByVal p_intNumParam As Integer, ByVal p_strLabel As String, ByVal p_eType As eNumTypeZone, ByVal p_strValeur As String, ByVal p_blnReadOnly As Boolean)

    Dim ctl As New ctlSaisieZoneParametrable

    ctl.Texte_Longueur_Champ = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#3311", "La valeur dépasse la capacité de stockage du champ de donnée.%/Vous ne pouvez pas enregistrer cette valeur")
    ctl.Numero_Zone = p_intNumParam
    ctl.Label = p_strLabel
    ' The phone country is read from the application-wide configuration, so every field uses the
    ' same country.
    ctl.PaysTelephone = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.CONFIGURATION_APPLICATION, eSousChapitreSysRegistre_General.CONFIG_APPLI, eCleSysRegistre_General.PAYS_APPLI)
    ctl.Type = p_eType
    ctl.Valeur = p_strValeur
    ctl.PositionGauche = 150
    ctl.LectureSeule = p_blnReadOnly
    flp_Parametres.Controls.Add(ctl)
    ' The flow break puts each field on its own row of the panel.
    flp_Parametres.SetFlowBreak(ctl, True)
    ' f_RemoveHandler("Parametres") detaches this handler before the next rebuild clears the
    ' panel.
    AddHandler ctl.Validated, AddressOf Change_Valeur_Parametre
    ctl.Width = flp_Parametres.Width - 15
    ctl.Height = 21
    ctl.Anchor = AnchorStyles.Left Or AnchorStyles.Right

  End Sub

  ''' <summary>
  ''' Writes a field edit back when its control is validated. With the task selected (0), the text
  ''' goes into the task's slot Numero_Zone. Otherwise the selected entity is loaded with the task's
  ''' code for that level, and the field is overwritten. _blnActualiseAffichage is set if the value
  ''' changed or the record reports a modification. The record is saved only when Valider(-1)
  ''' succeeds, and otherwise its last message is shown.
  ''' </summary>
  Private Sub Change_Valeur_Parametre(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim strEntite As String
    Dim oGestionEntite As claAppGestionEntite
    Dim objParam As ctlSaisieZoneParametrable

    oGestionEntite = New claAppGestionEntite(_oBag, _oPlanning)
    objParam = CType(sender, ctlSaisieZoneParametrable)

    If _intSelectionCourante = 0 Then
      ClasseGestion.set_Valeur_Parametrable(objParam.Numero_Zone, objParam.ToString)
    Else
      strEntite = ClasseGestion.get_Code_Entite(_intSelectionCourante)
      ' If the entity fails to load, nothing is written, but Decharger below still runs.
      If oGestionEntite.Charger(_intSelectionCourante, strEntite) Then
        If oGestionEntite.Enregistrement.DONNEE_PARAM(objParam.Numero_Zone) <> objParam.ToString Then
          _blnActualiseAffichage = True
        End If
        oGestionEntite.Enregistrement.DONNEE_PARAM(objParam.Numero_Zone) = objParam.ToString
        If oGestionEntite.Valider(-1) Then
          If oGestionEntite.EstModifie Then
            _blnActualiseAffichage = True
          End If
          oGestionEntite.Enregistrer()
        Else
          MessageBox.Show(oGestionEntite.Dernier_Message, _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1813", "Erreur lors de l'enregistrement de l'entité"))
        End If
      End If
      oGestionEntite.Decharger()
    End If
  End Sub

  ''' <summary>
  ''' Génération de l'affichage lors de la séléction d'une entité parmis l'ensemble des entités de la tache
  ''' </summary>
  ''' <param name="sender"> Picker déclencheur de la séléction </param>
  ''' <param name="e">Parametre par defaut , non utilisé ici</param>
  Private Sub f_Selection_Entite(ByRef sender As Object, ByVal e As System.EventArgs)

    Dim lngEntiteNumero As Integer
    ' The picker's Tag holds the entity level, and 0 stands for the task itself.
    lngEntiteNumero = CType(sender, VsCodeLibellePicker).Tag

    ' Selection events raised while the form is still loading are ignored.
    If Not _FormulaireCharge Then
      Exit Sub
    End If

    ' Reselecting the current picker does nothing, and the preference is not saved again.
    If _intSelectionCourante <> lngEntiteNumero Then
      If f_Enregistre_Valeurs_Entite() = False Then
        MessageBox.Show(Me, "Erreur lors de l'enregistrement des valeurs des informations complémentaire", "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' On failure the previous picker is re-checked: ENTITE_TACHE for the task, or ENTITE_n for
        ' an entity.
        If _intSelectionCourante = 0 Then
          CType(flp_Entites.Controls.Item("ENTITE_TACHE"), VsCodeLibellePicker).SetCheck()
        Else
          CType(flp_Entites.Controls.Item("ENTITE_" & _intSelectionCourante), VsCodeLibellePicker).SetCheck()
        End If
      End If
      Select Case lngEntiteNumero
        Case 0
          f_Tache_Affiche_Informations()
        Case Else
          ' Editing is granted to admins, or to Responsables when the mode is not
          ' NormalConsultation and modification is not restricted. Inside this Else the mode is
          ' already not NormalConsultation, so a Responsable with _blnModificationRestreinte True
          ' gets a read-only view.
          If _ModeSaisie = eModeSaisie.NormalConsultation Then
            f_Entite_Affiche_Informations(lngEntiteNumero, True)
          Else
            If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.ADMIN) OrElse
              (_oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Responsable) And
              ((_ModeSaisie = eModeSaisie.NormalConsultation) Or (_blnModificationRestreinte = True)) = False) Then
              f_Entite_Affiche_Informations(lngEntiteNumero, False)
            Else
              f_Entite_Affiche_Informations(lngEntiteNumero, True)
            End If
          End If
      End Select
      ' The selection is updated after the panel is built, so later edits in
      ' Change_Valeur_Parametre go to the entity now displayed.
      _intSelectionCourante = lngEntiteNumero

      ' The chosen tab number is stored as a user preference under ONGLET_SELECTIONNE.
      _oPlanning.Utilisateur_Courant.SetPreference(eChapitreSysRegistreUtilisateur.PREFERENCE_INTERFACE, eSousChapitreSysRegistreUtilisateur.APPARENCE_FENETRE_GENERIQUE, eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.ONGLET_SELECTIONNE, lngEntiteNumero)

    End If

  End Sub

  Private Function f_Enregistre_Valeurs_Entite() As Boolean
    Return True

  End Function

  Private Sub f_Entite_GotFocus(sender As Object, e As EventArgs)

  End Sub

  ''' <summary>
  ''' Affiche des informations supplémentaires concernant le picker cliqué
  ''' </summary>
  Private Sub f_Affiche_Code_Entite(ByRef sender As Object, ByVal e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelle)
    ' Opens the clicked entity in a modal frmDetailEntite. If the dialog returns OK, the parameter
    ' panel is redrawn. Afterwards the entity is reloaded so the labels of its linked lower-level
    ' pickers and its own picker show the stored values.
    Dim pckPicker As VsCodeLibellePicker
    Dim oGestionEntite As claAppGestionEntite
    Dim strLibelleLiaison As String
    ' An empty code opens nothing and leaves all labels unchanged.
    If e.Code.Trim.Length > 0 Then
      ' Création d'une instance du formulaire ( pour conserver les informations dans une autre fenêtre )
      Dim FormEntiteContenu As New frmDetailEntite(_oBag, _oPlanning, Nothing, New claPaletteDP)
      ' Links cannot be changed from this dialog.
      FormEntiteContenu.Active_Modification_Liaisons = False
      ' In consultation mode the dialog opens in NormalConsultation. Otherwise, users who pass the
      ' admin/Responsable rule get NormalLectureSeule, and all others get NormalConsultation.
      If _ModeSaisie = eModeSaisie.NormalConsultation Then
        FormEntiteContenu.Formulaire_Configurer(eModeSaisie.NormalConsultation,
                                                CType(sender, VsCodeLibellePicker).Tag,
                                                e.Code)
      Else
        If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.ADMIN) OrElse
              (_oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Responsable) And
              ((_ModeSaisie = eModeSaisie.NormalConsultation) Or (_blnModificationRestreinte = True)) = False) Then
          FormEntiteContenu.Formulaire_Configurer(eModeSaisie.NormalLectureSeule,
                                                  CType(sender, VsCodeLibellePicker).Tag,
                                                  e.Code)
        Else
          FormEntiteContenu.Formulaire_Configurer(eModeSaisie.NormalConsultation,
                                                  CType(sender, VsCodeLibellePicker).Tag,
                                                  e.Code)
        End If
      End If

      If FormEntiteContenu.ShowDialog(Me) = DialogResult.OK Then
        If _ModeSaisie = eModeSaisie.NormalConsultation Then
          f_Entite_Affiche_Informations(CType(sender, VsCodeLibellePicker).Tag, True)
        Else
          If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.ADMIN) OrElse
              (_oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Responsable) And
              ((_ModeSaisie = eModeSaisie.NormalConsultation) Or (_blnModificationRestreinte = True)) = False) Then
            f_Entite_Affiche_Informations(CType(sender, VsCodeLibellePicker).Tag, False)
          Else
            f_Entite_Affiche_Informations(CType(sender, VsCodeLibellePicker).Tag, True)
          End If
          ' The entity-modified flag is raised only outside consultation mode.
          _blnModificationEntite = True
        End If
      End If
      ' The dialog's management class is cancelled and the form disposed whatever the dialog
      ' result was.
      FormEntiteContenu.ClasseGestion.Annuler()
      FormEntiteContenu.Dispose()
      FormEntiteContenu = Nothing
      ' Affichage des nouveaux libelle apres modification de l'entité en cours
      strLibelleLiaison = String.Empty
      oGestionEntite = New claAppGestionEntite(_oBag, _oPlanning)
      If oGestionEntite.Charger(CType(sender, VsCodeLibellePicker).Tag, e.Code) Then
        ' For each lower level 1 to Tag - 1 whose link is active, picker ENTITE_n gets the label
        ' stored in SUP_LIB_ENTITE_n. Example: Tag 4 with an active link to level 2 sets
        ' ENTITE_2's label from SUP_LIB_ENTITE_2.
        For lngIndex As Integer = 1 To CInt(CType(sender, VsCodeLibellePicker).Tag - 1)
          If oGestionEntite.ConfigEntite.get_Liaison_Active(lngIndex) Then
            Select Case lngIndex
              Case 1
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_1
              Case 2
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_2
              Case 3
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_3
              Case 4
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_4
              Case 5
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_5
              Case 6
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_6
              Case 7
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_7
              Case 8
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_8
              Case 9
                strLibelleLiaison = oGestionEntite.Enregistrement.SUP_LIB_ENTITE_9
            End Select
            pckPicker = CType(flp_Entites.Controls.Item("ENTITE_" & lngIndex), VsCodeLibellePicker)
            If pckPicker IsNot Nothing Then
              pckPicker.SetLibelle(strLibelleLiaison)
            End If
          End If
        Next
        ' The clicked picker itself shows the entity's own LIB_ENTITE.
        pckPicker = CType(flp_Entites.Controls.Item("ENTITE_" & CType(sender, VsCodeLibellePicker).Tag), VsCodeLibellePicker)
        If pckPicker IsNot Nothing Then
          pckPicker.SetLibelle(oGestionEntite.Enregistrement.LIB_ENTITE)
        End If
      End If
      ' Annuler before Decharger discards anything pending on this read instance.
      oGestionEntite.Annuler()
      oGestionEntite.Decharger()
    End If
  End Sub

  ''' <summary>
  ''' Opens frmDetailEntite in CreationTransactionnelle for level p_Num_Entite. Only when the dialog
  ''' returns OK are p_strCode and p_strLib filled from the new entity and the result set to True.
  ''' Otherwise the ByRef arguments are left as they were.
  ''' </summary>
  Private Function f_Affiche_Nouvelle_Entite(ByRef p_strCode As String, ByRef p_strLib As String, ByVal p_Num_Entite As Integer) As Boolean


    Dim FormEntiteContenu As New frmDetailEntite(_oBag, _oPlanning, Nothing, New claPaletteDP)
    Dim lngNumLiasonForce As Integer
    Dim oGestionConfig As claAppGestionConfigEntite

    oGestionConfig = New claAppGestionConfigEntite(_oBag, _oPlanning)
    oGestionConfig.Lecture_Seule = True
    f_Affiche_Nouvelle_Entite = False
    ' Level 1 has no lower level to link to, so no forced link is searched.
    If p_Num_Entite > 1 Then
      lngNumLiasonForce = p_Num_Entite - 1
      If oGestionConfig.Charger(p_Num_Entite) Then
        ' Searches downward from p_Num_Entite - 1 for the nearest level that is both active in
        ' this level's config and already coded on the task. Example: level 4 with links to 3 and
        ' 1, and a task code only at level 1, forces the link to level 1.
        While lngNumLiasonForce >= 1
          If oGestionConfig.get_Liaison_Active(lngNumLiasonForce) AndAlso ClasseGestion.get_Code_Entite(lngNumLiasonForce).Trim.Length > 0 Then
            FormEntiteContenu.Cod_Liaison_Force = ClasseGestion.get_Code_Entite(lngNumLiasonForce)
            FormEntiteContenu.Num_Liaison_Force = lngNumLiasonForce
            Exit While
          End If
          lngNumLiasonForce -= 1
        End While
        oGestionConfig.Decharger()
      End If
    End If
    FormEntiteContenu.Masque_Suivant = True
    If FormEntiteContenu.Formulaire_Configurer(eModeSaisie.CreationTransactionnelle, p_Num_Entite, Nothing) Then
      If FormEntiteContenu.ShowDialog(Me) = DialogResult.OK Then

        p_strCode = FormEntiteContenu.ClasseGestion.Code
        p_strLib = FormEntiteContenu.ClasseGestion.Libelle
        f_Affiche_Nouvelle_Entite = True
      End If
    End If
    ' Cleanup runs whatever the dialog result, including when Formulaire_Configurer fails.
    FormEntiteContenu.ClasseGestion.Annuler()
    FormEntiteContenu.Dispose()
    FormEntiteContenu = Nothing
    oGestionConfig.Annuler()
    oGestionConfig.Decharger()

  End Function


  ''' <summary>
  ''' Raffraichissement des informations affichées apres changement de code entité dans le picker 
  ''' </summary>
  ''' <param name="sender">Picker déclencheur de la modification </param>
  ''' <param name="e">Parametre par defaut non utilisé</param>
  Private Sub f_Changement_Code_Entite(ByRef sender As Object, ByRef e As System.EventArgs)
    Dim lngNumEntiteliee As Integer
    Dim strCodeEntitelie As String

    ' Tag gives the level and GetCode the new code, and both feed the lower-level propagation
    ' below.
    lngNumEntiteliee = CType(sender, VsCodeLibellePicker).Tag
    strCodeEntitelie = CType(sender, VsCodeLibellePicker).GetCode

    'Mise à jour des valeurs suivant entite liées, positionnées sur l'entite en cours de modification (seulement utile sur creation de tache)
    f_Positionne_Entites(lngNumEntiteliee, strCodeEntitelie)

    ' The same access rule as in selection decides whether the redrawn fields are editable.
    If _ModeSaisie = eModeSaisie.NormalConsultation Then
      f_Entite_Affiche_Informations(CType(sender, VsCodeLibellePicker).Tag, True)
    Else
      If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.ADMIN) OrElse
          (_oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Responsable) And
          ((_ModeSaisie = eModeSaisie.NormalConsultation) Or (_blnModificationRestreinte = True)) = False) Then
        f_Entite_Affiche_Informations(CType(sender, VsCodeLibellePicker).Tag, False)

      Else
        f_Entite_Affiche_Informations(CType(sender, VsCodeLibellePicker).Tag, True)

      End If
    End If


  End Sub

  ''' <summary>
  ''' Rebuilds the lookup filters of an ENTITE picker before its list is shown. The list is limited
  ''' to rows of the picker's own level. Then, for each lower-level picker (task excluded) whose
  ''' link is active in this level's config, a filter is added that pairs COD_ENTITE_LIEE_n and
  ''' SUP_LIB_ENTITE_n with that picker's current code and label. Example: picker 3 linked to level
  ''' 1 adds a filter on COD_ENTITE_LIEE_1 with picker 1's code.
  ''' </summary>
  Private Sub f_Demande_Filtrage_Entite(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelleFiltrage)
    Dim lngEntiteNumero As Integer
    Dim oClassGestionConfigEntite As claAppGestionConfigEntite
    Dim oClasseGestionConfigLiaison As claAppGestionConfigEntite
    Dim objPickerFils As VsCodeLibellePicker
    lngEntiteNumero = CType(sender, VsCodeLibellePicker).Tag
    oClassGestionConfigEntite = New claAppGestionConfigEntite(_oBag, _oPlanning)
    oClasseGestionConfigLiaison = New claAppGestionConfigEntite(_oBag, _oPlanning)
    objPickerFils = CType(sender, VsCodeLibellePicker)
    oClassGestionConfigEntite.Lecture_Seule = True
    oClasseGestionConfigLiaison.Lecture_Seule = True
    If CType(sender, VsCodeLibellePicker).Table = "ENTITE" Then
      ' The permanent filter keeps only rows whose NUM_ENTITE equals this picker's level.
      objPickerFils.Filtre_Permanent = "NUM_ENTITE = " & CType(sender, VsCodeLibellePicker).Tag
      objPickerFils.SupprimmeFiltre(-1)
      objPickerFils.SupprimmeOption(-1)
      oClasseGestionConfigLiaison.Charger(CType(sender, VsCodeLibellePicker).Tag)
      ' Every control in flp_Entites is cast to VsCodeLibellePicker by this loop.
      For Each objPicker As VsCodeLibellePicker In flp_Entites.Controls
        If objPicker.Tag < CType(sender, VsCodeLibellePicker).Tag AndAlso objPicker.Tag <> 0 Then
          ' The lower level's config supplies the column captions LABEL_COD_ENTITE and
          ' LABEL_LIB_ENTITE shown for the added filter.
          If oClassGestionConfigEntite.Charger(objPicker.Tag) AndAlso _
            oClasseGestionConfigLiaison.get_Liaison_Active(objPicker.Tag) Then
            objPickerFils.Ajoute_Filtre_Code_Libelle(objPicker.Tag, objPicker.Label_Texte, _
                                               "COD_ENTITE_LIEE_" & CType(objPicker, VsCodeLibellePicker).Tag, _
                                               "SUP_LIB_ENTITE_" & CType(objPicker, VsCodeLibellePicker).Tag, _
                                               oClassGestionConfigEntite.Enregistrement.LABEL_COD_ENTITE, _
                                               oClassGestionConfigEntite.Enregistrement.LABEL_LIB_ENTITE, _
                                               objPicker.GetCode(), _
                                               objPicker.GetLibelle(), _
                                               "")
          End If
          ' The lower config is unloaded for every lower picker visited, whether or not its
          ' Charger succeeded.
          oClassGestionConfigEntite.Decharger()
        End If
      Next

      oClasseGestionConfigLiaison.Decharger()
    End If

  End Sub

  ''' <summary>
  ''' Works like f_Affiche_Nouvelle_Entite but opens in DuplicationTransactionnelle with p_strCode
  ''' as the source. On OK, p_strCode is overwritten with the new entity's code and p_strLib with
  ''' its label.
  ''' </summary>
  Private Function f_Duplique_Nouvelle_Entite(ByRef p_strCode As String, ByRef p_strLib As String, ByVal p_Num_Entite As Integer) As Boolean


    Dim FormEntiteContenu As New frmDetailEntite(_oBag, _oPlanning, Nothing, New claPaletteDP)
    Dim lngNumLiasonForce As Integer
    Dim oGestionConfig As claAppGestionConfigEntite

    oGestionConfig = New claAppGestionConfigEntite(_oBag, _oPlanning)
    oGestionConfig.Lecture_Seule = True
    f_Duplique_Nouvelle_Entite = False
    If p_Num_Entite > 1 Then
      lngNumLiasonForce = p_Num_Entite - 1
      If oGestionConfig.Charger(p_Num_Entite) Then
        While lngNumLiasonForce >= 1
          If oGestionConfig.get_Liaison_Active(lngNumLiasonForce) AndAlso ClasseGestion.get_Code_Entite(lngNumLiasonForce).Trim.Length > 0 Then
            FormEntiteContenu.Cod_Liaison_Force = ClasseGestion.get_Code_Entite(lngNumLiasonForce)
            FormEntiteContenu.Num_Liaison_Force = lngNumLiasonForce
            Exit While
          End If
          lngNumLiasonForce -= 1
        End While
        oGestionConfig.Decharger()
      End If
    End If
    FormEntiteContenu.Masque_Suivant = True
    ' p_strCode is passed as the entity to copy. Unlike creation, no Nothing is passed here.
    If FormEntiteContenu.Formulaire_Configurer(eModeSaisie.DuplicationTransactionnelle, p_Num_Entite, p_strCode) Then
      If FormEntiteContenu.ShowDialog(Me) = DialogResult.OK Then

        p_strCode = FormEntiteContenu.ClasseGestion.Code
        p_strLib = FormEntiteContenu.ClasseGestion.Libelle
        f_Duplique_Nouvelle_Entite = True
      End If
    End If
    FormEntiteContenu.ClasseGestion.Annuler()
    FormEntiteContenu.Dispose()
    FormEntiteContenu = Nothing
    oGestionConfig.Annuler()
    oGestionConfig.Decharger()

  End Function

#End Region

#Region "Fonctions générales de Gestion des Onglets"

  ''' <summary>
  ''' Application de RemoveHandler sur les contrôles des différents onglets
  ''' </summary>
  Private Sub f_RemoveHandler(ByVal p_strCible As String)

    ' Each target detaches exactly the handlers its panel's controls receive. In .NET, removing a
    ' handler that is not attached has no effect, so calling this on a fresh panel is harmless.
    Select Case p_strCible

      Case "Element_Technique"
        For Each ctlPanel As Control In flp_Elements_Technique.Controls
          If TypeOf ctlPanel Is VsCodeLibellePicker Then
            With CType(ctlPanel, VsCodeLibellePicker)
              RemoveHandler .Affiche_Code, AddressOf f_Affiche_Code_Element_Technique
              RemoveHandler .GotFocus, AddressOf f_Element_Technique_GotFocus
              RemoveHandler .Changement_Code, AddressOf f_Changement_Code_Element_Technique
              RemoveHandler .Demande_Filtrage, AddressOf f_Demande_Filtrage_Element_Technique
              RemoveHandler .Selection, AddressOf f_Selection_Element_Technique
              RemoveHandler .NouveauCodeLibellePicker, AddressOf f_Nouveau_Picker
            End With
          End If
        Next
      Case "Entite"
        For Each ctlPanel As Control In flp_Entites.Controls
          If TypeOf ctlPanel Is VsCodeLibellePicker Then
            With CType(ctlPanel, VsCodeLibellePicker)
              RemoveHandler .Affiche_Code, AddressOf f_Affiche_Code_Entite
              RemoveHandler .GotFocus, AddressOf f_Entite_GotFocus
              RemoveHandler .Changement_Code, AddressOf f_Changement_Code_Entite
              RemoveHandler .Demande_Filtrage, AddressOf f_Demande_Filtrage_Entite
              RemoveHandler .Selection, AddressOf f_Selection_Entite
              RemoveHandler .NouveauCodeLibellePicker, AddressOf f_Nouveau_Picker
            End With
          End If
        Next
      Case "Marqueur"
        For Each objControle As Control In flp_Marqueurs.Controls
          ' Marker controls are recognised by their MARQUEUR_ name prefix and then cast to
          ' ctlDetailTacheMarqueur.
          If objControle.Name.StartsWith("MARQUEUR_") Then   'Traitement pour les controles Marqueur :
            With CType(objControle, ctlDetailTacheMarqueur)
              RemoveHandler .ClickMarqueur, AddressOf evt_ClickMarqueur
              RemoveHandler .DesactiveMarqueur, AddressOf evt_DesactiveMarqueur
            End With
          End If
        Next
      Case "Parametres"
        For Each ctlPanel As Control In flp_Parametres.Controls
          If TypeOf ctlPanel Is ctlSaisieZoneParametrable Then
            With CType(ctlPanel, ctlSaisieZoneParametrable)
              RemoveHandler .Validated, AddressOf Change_Valeur_Parametre
            End With
          End If
        Next

    End Select

  End Sub


#End Region

#Region "Gestion ouglet Element Technique"
  ''' <summary>
  ''' Rebuilds the technical-element pickers from up to 20 configured elements. An element is kept
  ''' only if its label is non-blank, the task's resource is loaded and the element is active on
  ''' that resource. A flow break is then placed after the picker that ends the first half, which
  ''' splits them into two groups.
  ''' </summary>
  Private Sub Formulaire_Initialise_ElementTechnique(Optional ByVal p_blnSuspend As Boolean = False)
    Dim oGestionConfig As claAppGestionConfigElementTechnique
    Dim lngChapitres, lngNumElementTechnique As Integer
    Dim lngCount As Integer


    oGestionConfig = New claAppGestionConfigElementTechnique(_oBag, _oPlanning)
    lngChapitres = 0
    lngCount = 0
    If p_blnSuspend Then SuspendLayout()
    oGestionConfig.Lecture_Seule = True
    f_RemoveHandler("Element_Technique")
    flp_Elements_Technique.Controls.Clear()
    For lngNumElementTechnique = 1 To 20
      If oGestionConfig.Charger(lngNumElementTechnique) Then
        If oGestionConfig.Enregistrement.LABEL_ELEMENT_TECHNIQUE.Trim.Length > 0 Then
          If ClasseGestion.Ressource.EstCharger AndAlso _
            ClasseGestion.Ressource.Test_Element_Technique_Actif(lngNumElementTechnique) Then
            f_Ajoute_Picker_Element_Technique(lngNumElementTechnique, oGestionConfig)
            lngCount += 1
          End If
        End If
      End If
      ' Each config is unloaded before the next number is loaded, including when Charger failed.
      oGestionConfig.Decharger()
    Next
    ' Half the picker count, rounded up. Example: 5 pickers gives Ceiling(2.5) = 3, so the break
    ' follows the third existing TECHNIQUE_ picker.
    lngCount = Math.Ceiling(lngCount / 2)
    If lngCount > 0 Then
      For I As Integer = 1 To 20
        ' Only pickers that exist are counted, so gaps in element numbering do not shift the break
        ' point.
        If flp_Elements_Technique.Controls.Item("TECHNIQUE_" & I) IsNot Nothing Then
          lngChapitres += 1
        End If
        ' The count reaches the target only on a pass where a picker was just counted, so the
        ' break is set on a control that exists.
        If lngChapitres >= lngCount Then
          flp_Elements_Technique.SetFlowBreak(flp_Elements_Technique.Controls.Item("TECHNIQUE_" & I), True)
          Exit For
        End If
      Next
    End If
    ' ResumeLayout is called only when layout was suspended above, keeping the two calls paired.
    If p_blnSuspend Then ResumeLayout()
  End Sub


  Private Sub f_Selection_Element_Technique(ByRef sender As Object, ByVal e As System.EventArgs)

  End Sub

  Private Function f_Enregistre_Valeurs_Element_Technique() As Boolean
    Return True

  End Function


  Private Sub f_Element_Technique_GotFocus(sender As Object, e As EventArgs)

  End Sub

#End Region

End Class
