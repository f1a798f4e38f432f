' The form fills a task detail window from the task held in ClasseGestion and sets its captions
' for the current language. Formulaire_Localiser sets tab, label and field captions through
' _oBag.Local.GetText, passing the French literal as the default text.
' f_Positionne_Donnees_Formulaire loads every section in one pass. Formulaire_Actualise_Affichage
' reloads only the sections whose flags are set in an eTypeActualisation mask, and refreshes the
' title and layout for some of those flags. The section routines write to shared field controls
' and tab colours, and the system alert routine reads the manual alert text written just before
' it, so their order matters.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.ToolsCS

Imports DirectPlanning.AppData

Partial Public Class frmDetailTache
  Inherits frmAdvDetailRoot

#Region "Localisation du formulaire"
  '
  ' Place les libellés du formulaire en fonction de la langue courante
  '---
  Protected Overrides Sub Formulaire_Localiser()
    ' The base class sets its own captions first. The two child detail controls are optional, so
    ' each is localised only when it exists.
    MyBase.Formulaire_Localiser()

    ' on traduit les contrôles gérés par la classe
    If _ctlDetailTache IsNot Nothing Then _ctlDetailTache.Localiser(_oBag)
    If _ctlDetailQuantite IsNot Nothing Then _ctlDetailQuantite.Localiser(_oBag)

    ' Each GetText call takes the resource set, a key and a default text. The same key is reused
    ' wherever the same caption appears, such as "_#1543" for both the Alertes tab and the alert
    ' section line.
    tab_Informations.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1795", "Informations")
    ' The progress tab caption is set only when the HideEtatAvancement registry value is False.
    ' Otherwise its text is left as it was.
    If Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.Taches, eCleSysRegistre_Taches.HideEtatAvancement) Then
      tab_Realise.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1796", "Etat d'avancement")
    End If

    tab_Technique.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1062", "Eléments techniques")
    tab_Contraintes.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1797", "Contraintes horaires")

    tab_Marqueurs.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1542", "Marqueurs")

    tab_Alertes.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1543", "Alertes")
    tab_Notes.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1378", "Notes")

    ' section Alerte
    lin_Alerte.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1543", "Alertes")
    txt_Alerte_Manuelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1798", "Alerte manuelle")
    txt_Com_Alerte_Manuelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0205", "Commentaires")

    txt_Alerte_Systeme.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1799", "Alerte système")

    ' section Contrainte Horaire
    ' - Date de début de planification -
    lbl_Debut_au_plus_tot_tache.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1800", "Début au plus tôt de la tâche")
    chk_Contrainte_Debut_Manuelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1801", "Imposée manuellement")
    dte_Contrainte_Debut_Predecesseur.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1802", "Contrainte imposée par les tâches en amont")
    dte_Contrainte_Debut_Marqueur.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1803", "Imposée par l'un des marqueurs")
    ' The real start field reuses key "_#1800", so it shows the same caption as the section
    ' heading above it.
    dte_Contrainte_Debut_Reelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1800", "Début au plus tôt de la tâche")
    ' Text and LabelText are set separately: the label reads "Alerte" and the box starts with
    ' "Aucune alerte". f_Positionne_Donnees_Formulaire_Contraines_Horaires later writes the box
    ' content through BoxText.
    txt_Alerte_trop_tot.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1804", "Aucune alerte")
    txt_Alerte_trop_tot.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0385", "Alerte")
    ' - Date de début de planification de la gamme -
    lbl_Debut_au_plus_tot_gamme.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1805", "Début au plus tôt de la gamme")
    dte_Debut_Gamme_Reelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1805", "Début au plus tôt de la gamme")
    ' - Date de fin de planification -
    lbl_fin_au_plus_tard_tache.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1806", "Fin au plus tard de la tâche")
    chk_Contrainte_Fin_Manuelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1801", "Imposée manuellement")
    dte_Contrainte_Fin_Successeurs.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1807", "Contrainte imposée par les tâches en aval")
    dte_Contrainte_Fin_Reelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1806", "Fin au plus tard de la tâche")
    txt_Alerte_trop_tard.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1804", "Aucune alerte")
    txt_Alerte_trop_tard.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0385", "Alerte")
    ' - Date de fin de planification de la gamme -
    lbl_fin_au_plus_tard_gamme.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1808", "Fin au plus tard de la gamme")
    dte_Fin_Gamme_Reelle.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1808", "Fin au plus tard de la gamme")

    ' section Notes
    pad_Memo.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1378", "Notes")
    ' The memo pad and the manual alert comment pad get further localisation from the main
    ' window's WinMain, after their labels are set here.
    frmMain.DefInstance.WinMain.Localiser_NotePad(pad_Memo)
    frmMain.DefInstance.WinMain.Localiser_NotePad(txt_Com_Alerte_Manuelle)

    ' The navigation control localises itself and takes no bag argument.
    CtlDetailTacheNavigation1.Localiser()

  End Sub
#End Region

#Region "Actualisation de l'affichage"
  '
  ' Action : Actualisation de l'affichage du formulaire
  ' Input  : Code_type_Actualisation
  '---
  Protected Overrides Sub Formulaire_Actualise_Affichage(ByVal eType As eTypeActualisation)
    ' SuspendLayout is paired with the ResumeLayout(True) at the end, so controls are filled
    ' without a relayout at each step.
    Me.SuspendLayout()

    ' _blnActionEnCours stays True while the sections are being filled. It is reset just before
    ' layout resumes.
    _blnActionEnCours = True

    ' TRAITEMENTS QUI S'EXECUTE DE TOUTE FACON
    ' Actualisation des données du formulaire

    If _ctlDetailQuantite IsNot Nothing Then _ctlDetailQuantite.Actualise_Affichage(eType)
    If _ctlDetailTache IsNot Nothing Then _ctlDetailTache.Actualise_Affichage(eType)

    ' eType is a bit mask, and each section is tested with And. For example, InfosTache Or Notes
    ' reloads the informations section, and reloads the notes only when the planning type is
    ' Agenda.
    If (eType And eTypeActualisation.InfosTache) <> 0 Then
      f_Positionne_Donnees_Formulaire_Informations()
    End If

    ' Markers are reloaded on every refresh of an Agenda planning, whatever the mask holds.
    If _oPlanning.Type_Planning = eTypePlanning.Agenda Then
      f_Positionne_Donnees_Formulaire_Marqueurs()
    End If

    ' DatesTache reloads the time constraints and both alert sections.
    If (eType And eTypeActualisation.DatesTache) <> 0 Then
      f_Positionne_Donnees_Formulaire_Contraines_Horaires()
      f_Positionne_Donnees_Formulaire_Alerte_Manuelle()
      f_Positionne_Donnees_Formulaire_Alerte_Systeme()
    End If
    ' Cycle also reloads the constraints, so a mask holding both DatesTache and Cycle runs that
    ' routine twice.
    If (eType And eTypeActualisation.Cycle) <> 0 Then
      f_Positionne_Donnees_Formulaire_Contraines_Horaires()
    End If

    If (eType And eTypeActualisation.Notes) <> 0 AndAlso _oPlanning.Type_Planning = eTypePlanning.Agenda Then
      f_Positionne_Donnees_Formulaire_Notes()
    End If

    If (eType And eTypeActualisation.ElementTechnique) <> 0 Then
      ' Only a full refresh, where eType equals All, calls
      ' Formulaire_Initialise_ElementTechnique(True) before refilling the pickers. An
      ' ElementTechnique flag on its own only refills them.
      If eType = eTypeActualisation.All Then
        Formulaire_Initialise_ElementTechnique(True)
      End If
      f_Positionne_Donnees_Formulaire_Elements_Technique()
    End If

    ' Any one of these five quantity flags reloads the quantity control, once.
    If (eType And eTypeActualisation.Quantite) <> 0 OrElse
      (eType And eTypeActualisation.SuiviQuantiteFin) <> 0 OrElse
      (eType And eTypeActualisation.SuiviQuantiteEntree) <> 0 OrElse
      (eType And eTypeActualisation.SuiviQuantiteSortie) <> 0 OrElse
      (eType And eTypeActualisation.SuiviQuantiteRebuts) <> 0 _
    Then
      f_Positionne_Donnees_Formulaire_Quantites()
    End If

    ' Positionne les données du formulaire
    f_Positionne_Donnees_Formulaire_Informations_Detail()

    ' The title and layout are recomputed only when one of these seven flags is set. A refresh
    ' with only DatesTache or Cycle keeps the current title and arrangement.
    If (eType And (eTypeActualisation.SuiviQuantiteFin Or
      eTypeActualisation.SuiviQuantiteRebuts Or
      eTypeActualisation.Quantite Or
      eTypeActualisation.InfosSupplementaire Or
      eTypeActualisation.ElementTechnique Or
      eTypeActualisation.Notes Or
      eTypeActualisation.Invalidate)) <> 0 Then
      Formulaire_Affiche_Titre()
      Formulaire_Agencer()
    End If

    _blnActionEnCours = False
    Me.ResumeLayout(True)

  End Sub
  '
#End Region

#Region "Affichage des titres"
  '
  ' Place le titre du formulaire dans la propriete txt.libelle de la page
  '
  '---
  Private Sub Formulaire_Affiche_Titre()

    ' %1 is filled with the task identifier.
    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2839", "Identifiant de la tâche n° %1", CStr(ClasseGestion.Identifiant))
    ' A non-blank ERP identifier is appended after three spaces in brackets. For example,
    ' identifier 42 with ERP value " X7 " gives "Identifiant de la tâche n° 42   [X7]".
    If ClasseGestion.Identifiant_ERP.Trim.Length > 0 Then Me.Text = Me.Text & Space(3) & "[" & ClasseGestion.Identifiant_ERP.Trim & "]"

  End Sub
#End Region

#Region "Positionne les données verticales dans le formulaire"

  ''' <summary>
  ''' Changes the task's resource code through ChangeCodeRessource, passing True and
  ''' DialogResult.No. A False result raises an exception instead of returning.
  ''' </summary>
  Public Sub SetRessource(p_CodeRessource As String)
    If Not ClasseGestion.ChangeCodeRessource(p_CodeRessource, True, DialogResult.No) Then
      Throw New Exception("Internal error : ChangeCodeRessource")
    End If
  End Sub

  ''' <summary>
  ''' Runs after a save. It keeps the saved task's end date and resource in fields, and
  ''' f_Positionne_Donnees_Formulaire reads them to chain the next task. It then resets
  ''' SUP_A_CONTROLER to 0.
  ''' </summary>
  Protected Overrides Sub f_Positionne_Donnees_Enregistrement()

    ' ce code est exécuter lorque l'on est en enchaînement / génération de tâche
    _dteFinDerniereTache = ClasseGestion.Date_Fin_Tache
    _strCodeRessourceDerniereTache = ClasseGestion.Code_Ressource

    ClasseGestion.Enregistrement.SUP_A_CONTROLER = 0

  End Sub

#End Region

#Region "Positionne les données du formulaire"
  '
  ' Action : Positionne les contrôles du Formulaire suivant les données de la tache
  ' Input  : claTache
  '---
  Protected Overrides Sub f_Positionne_Donnees_Formulaire()

    ' Every section routine reads ClasseGestion, so a missing task object stops loading here.
    If ClasseGestion Is Nothing Then
      Throw New Exception("Internal error : the object doesn't exist")
    End If

    If _ctlDetailTache IsNot Nothing Then
      ' When a previous task's end was stored, the new task starts at that end on the same
      ' resource before the detail control loads it. For example, a task ending at 10:00 on R1
      ' makes the next one start at 10:00 on R1. This chaining happens only when _ctlDetailTache
      ' exists.
      If _dteFinDerniereTache IsNot Nothing Then
        ClasseGestion.Date_Debut_Tache = _dteFinDerniereTache
        ClasseGestion.ChangeCodeRessource(_strCodeRessourceDerniereTache, True, DialogResult.No)
      End If

      _ctlDetailTache.Charger(_oPlanning, ClasseGestion)
    End If

    ' The manual alert section must run before the system alert section, which reads its text.
    ' Unlike the partial refresh, markers and notes are loaded here whatever the planning type.
    f_Positionne_Donnees_Formulaire_Informations()
    f_Positionne_Donnees_Formulaire_Quantites()
    f_Positionne_Donnees_Formulaire_Elements_Technique()

    f_Positionne_Donnees_Formulaire_Marqueurs()

    f_Positionne_Donnees_Formulaire_Alerte_Manuelle()
    f_Positionne_Donnees_Formulaire_Alerte_Systeme()

    f_Positionne_Donnees_Formulaire_Contraines_Horaires()

    f_Positionne_Donnees_Formulaire_Notes()

  End Sub

#Region "Positionne Informations"
  ''' <summary>
  ''' Entity slots 1 to 10 map to pickers named ENTITE_1 to ENTITE_10 in flp_Entites. A slot with no
  ''' picker in the panel is skipped.
  ''' </summary>
  Private Sub f_Positionne_Donnees_Formulaire_Informations()

    Dim oCLP As VsCodeLibellePicker

    ' Chargement des entités
    With New claAppGestionEntite(_oBag, _oPlanning)
      ' One loader is reused for all slots. Decharger(True) runs after each slot, whether or not
      ' Charger succeeded.
      For iIndice As Integer = 1 To 10
        If .Charger(iIndice, ClasseGestion.Code_Entite(iIndice)) Then
          oCLP = CType(flp_Entites.Controls("ENTITE_" & CStr(iIndice)), VsCodeLibellePicker)
          If oCLP IsNot Nothing Then
            oCLP.SetCode(.Enregistrement.COD_ENTITE)
            oCLP.SetLibelle(.Enregistrement.LIB_ENTITE)
            ' Comparison binds tighter than And, so the picker is read-only only in Modification
            ' mode when Test_Acces_Restreint returns False.
            oCLP.ReadOnly = _ModeSaisie = eModeSaisie.Modification And Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint() ' (Onglet Entité)

          End If
        Else
          ' A slot whose entity does not load gets an empty code and label, so values left from a
          ' previous task are not shown.
          oCLP = CType(flp_Entites.Controls("ENTITE_" & CStr(iIndice)), VsCodeLibellePicker)
          If oCLP IsNot Nothing Then
            oCLP.SetCode(String.Empty)
            oCLP.SetLibelle(String.Empty)
            oCLP.ReadOnly = _ModeSaisie = eModeSaisie.Modification And Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint() ' (Onglet Entité)

          End If
        End If

        .Decharger(True)
      Next
    End With

    ' Visibility depends on how many controls the panel holds, not on how many entities loaded.
    If flp_Entites.Controls.Count = 0 Then
      tab_Informations.Visible = False
    Else
      tab_Informations.Visible = True
    End If

  End Sub

  Private Sub f_Positionne_Donnees_Formulaire_Informations_Detail()

    ' The first control of the panel is the default selection, number 0. The user preference
    ' PremiereEntite can select another entity picker instead.
    If flp_Entites.Controls.Count > 0 AndAlso (flp_Entites.Controls.Item(0) IsNot Nothing) Then

      'On affiche les entites par defaut qui  sont à zéro 
      'Sauf si l'utilisateur a fait une selection d'entité supérieur à 0(on prend la dernière selection) 
      Dim iNumEntite As Integer = CInt(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.IHM, eSousChapitreSysRegistreUtilisateur.Parametre, eCleSysRegistreUtilisateur_Fenetre_Detail_Tache.PremiereEntite))

      ' A preference of -1 means no value has been stored yet, and it is treated as 0.
      If iNumEntite = -1 Then ' registre non encore créer
        iNumEntite = 0
      End If

      ' And evaluates both sides, so a lookup of "ENTITE_0" also runs when iNumEntite is 0. For
      ' example, a preference of 3 with ENTITE_3 present checks that picker. A preference of 12
      ' with no ENTITE_12 falls back to the first control and selection 0.
      If Not iNumEntite = 0 And flp_Entites.Controls.Item("ENTITE_" & CStr(iNumEntite)) IsNot Nothing Then
        CType(flp_Entites.Controls.Item("ENTITE_" & CStr(iNumEntite)), VsCodeLibellePicker).SetCheck()
      Else
        CType(flp_Entites.Controls.Item(0), VsCodeLibellePicker).SetCheck()
        iNumEntite = 0
      End If

      _intSelectionCourante = iNumEntite

      ' AFFICHE DETAIL TACHE
      If _intSelectionCourante = 0 Then
        f_Tache_Affiche_Informations()
      Else
        ' In Modification mode the entity is always shown with True.
        If _ModeSaisie = eModeSaisie.Modification Then
          f_Entite_Affiche_Informations(_intSelectionCourante, True)
        Else
          ' Inside this Else, _ModeSaisie is never Modification. The test therefore reduces to:
          ' administrator, or planning manager when _blnModificationRestreinte is False. Those
          ' users get False, and all others get True.
          If _oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Administrateur) OrElse
           (_oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Gestionnaire_Planning) And
            Not (_ModeSaisie = eModeSaisie.Modification Or _blnModificationRestreinte)) Then
            f_Entite_Affiche_Informations(_intSelectionCourante, False)
          Else
            f_Entite_Affiche_Informations(_intSelectionCourante, True)
          End If
        End If
      End If
    End If

  End Sub
#End Region

  ''' <summary>
  ''' Quantities are handled entirely by the optional quantity control.
  ''' </summary>
  Private Sub f_Positionne_Donnees_Formulaire_Quantites()
    If _ctlDetailQuantite IsNot Nothing Then
      _ctlDetailQuantite.Charger(_oPlanning, ClasseGestion)
    End If
  End Sub

#Region "Positionne Elements Technique"
  '
  ' Action : Positionne les contrôles concernant les éléments technique
  ' Input  : claTache
  ' Output : Rempli le formulaire avec les éléments technique de la tache
  '---
  Private Sub f_Positionne_Donnees_Formulaire_Elements_Technique()

    Dim oCLP As VsCodeLibellePicker
    Dim iIndice As Integer
    Dim iNbAffichage As Integer

    ' _blnAutoriseModifCode stays False while the pickers are being filled and is set back to True
    ' at the end.
    _blnAutoriseModifCode = False

    ' Chargement des ET
    With New claAppGestionElementTechnique(_oBag, _oPlanning)
      iNbAffichage = 0
      ' Slots 1 to 20 map to pickers TECHNIQUE_n. A slot counts only when the resource is loaded
      ' and the element is active for that slot, even if its picker is missing or Charger fails.
      ' With no counted slot, for example when the resource is not loaded, the tab is hidden.
      For iIndice = 1 To 20
        If ClasseGestion.Ressource.EstCharger Then
          If ClasseGestion.Ressource.Test_Element_Technique_Actif(iIndice) Then
            oCLP = CType(flp_Elements_Technique.Controls("TECHNIQUE_" & CStr(iIndice)), VsCodeLibellePicker)
            ' When Charger returns False, the picker's code, label and colour are left as they
            ' were, and only ReadOnly is updated below.
            If .Charger(iIndice, ClasseGestion.Code_Element_Technique(iIndice)) AndAlso (oCLP IsNot Nothing) Then
              oCLP.SetCode(.Enregistrement.COD_ELEMENT_TECHNIQUE)
              oCLP.SetLibelle(.Enregistrement.LIB_ELEMENT_TECHNIQUE)
              ' COULEUR is stored as an ARGB integer.
              oCLP.SetCouleur(Color.FromArgb(.Enregistrement.COULEUR))
            End If
            If Not oCLP Is Nothing Then
              ' The picker is read-only when the task is locked, in Modification mode, or under
              ' restricted modification.
              oCLP.ReadOnly = (ClasseGestion.Verrouiller Or _ModeSaisie = eModeSaisie.Modification _
                   Or _blnModificationRestreinte) ' (Onglet Elements techniques)
            End If
            .Decharger()
            iNbAffichage += 1
          End If
        End If


      Next
      If iNbAffichage = 0 Then
        tab_Technique.Visible = False
      Else
        tab_Technique.Visible = True

      End If
    End With

    _blnAutoriseModifCode = True

  End Sub
#End Region

#Region "Positionne Dates"
  '
  ' Rempli le formulaire avec les des dates concernant les contraintes horaires 
  '---
  Private Sub f_Positionne_Donnees_Formulaire_Contraines_Horaires()

    ' ----------- DATES DE DEBUT DE PLANIFICATION --------------

    ' ------------------------------------------------------------
    ' Début Contrainte manuelle
    If ClasseGestion.GetDateContrainte(eTypeContrainte.DebutManuelle, -1) = #12/31/1899# Then
      chk_Contrainte_Debut_Manuelle.Checked = False
      dte_Contrainte_Debut_Manuelle.BoxDate = Date.MinValue
    Else
      chk_Contrainte_Debut_Manuelle.Checked = True
      dte_Contrainte_Debut_Manuelle.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.DebutManuelle, -1)
    End If

    ' In Modification mode without restriction, the manual date is always read-only. Otherwise it
    ' is editable only when the task is not locked and the box is ticked.
    If _oPlanning.ModeSaisie = eModeSaisie.Modification And Not _blnModificationRestreinte Then
      dte_Contrainte_Debut_Manuelle.ReadOnly = True ' (aucune action possible)
    Else
      dte_Contrainte_Debut_Manuelle.ReadOnly = ClasseGestion.Verrouiller OrElse Not chk_Contrainte_Debut_Manuelle.Checked
    End If

    ' Début Contrainte imposée par les marqueurs
    dte_Contrainte_Debut_Marqueur.ReadOnly = True
    ' Début Contrainte imposée par les tâches en amont
    dte_Contrainte_Debut_Predecesseur.ReadOnly = True
    ' The marker, predecessor and real start dates are computed values and are always shown
    ' read-only.
    dte_Contrainte_Debut_Reelle.ReadOnly = True

    dte_Contrainte_Debut_Marqueur.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.DebutMarqueur, -1)
    dte_Contrainte_Debut_Predecesseur.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.DebutPredecesseur, -1)

    ' on positionne la date exactement calculé par DP (la valeur précédente peut-être un cran en avant)
    dte_Contrainte_Debut_Reelle.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.DebutReelle, -1)

    ' ----------- DATES DE FIN DE PLANIFICATION --------------

    ' ------------------------------------------------------------

    ' Fin Contrainte manuelle
    If ClasseGestion.GetDateContrainte(eTypeContrainte.FinManuelle, -1) = #12/31/1899# Then
      chk_Contrainte_Fin_Manuelle.Checked = False
      dte_Contrainte_Fin_Manuelle.BoxDate = Date.MinValue
    Else
      chk_Contrainte_Fin_Manuelle.Checked = True
      dte_Contrainte_Fin_Manuelle.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.FinManuelle, -1)
    End If

    ' affiche l'onglet en gris que si il y a une alerte
    tab_Contraintes.CouleurSpecifique = Color.White

    ' Num_Alerte_Tache 1 fills the early box, and 2 or 3 fill the late box. The tab takes the
    ' colour of the filled box. For example, with 2 the early box reads "Aucune alerte" on
    ' LemonChiffon, and the late box and tab take the alert colour. Any other positive number
    ' leaves both boxes empty of alerts and the tab white.
    If ClasseGestion.Num_Alerte_Tache > 0 Then
      ' uniquement si la première est active, on affiche l'alerte
      If ClasseGestion.Num_Alerte_Tache = 1 Then
        txt_Alerte_trop_tot.BoxText = ClasseGestion.Libelle_Alerte_Tache()
        txt_Alerte_trop_tot.BoxRoBackColor = Color.FromArgb(ClasseGestion.Couleur_Alerte_Tache())
        tab_Contraintes.CouleurSpecifique = txt_Alerte_trop_tot.BoxRoBackColor
      Else
        txt_Alerte_trop_tot.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1804", "Aucune alerte")
        txt_Alerte_trop_tot.BoxRoBackColor = Color.LemonChiffon
      End If

      ' uniquement si la 2 ou la 3eme est active, on affiche l'alerte
      If ClasseGestion.Num_Alerte_Tache = 3 OrElse _
         ClasseGestion.Num_Alerte_Tache = 2 Then
        txt_Alerte_trop_tard.BoxText = ClasseGestion.Libelle_Alerte_Tache()
        txt_Alerte_trop_tard.BoxRoBackColor = Color.FromArgb(ClasseGestion.Couleur_Alerte_Tache())
        tab_Contraintes.CouleurSpecifique = txt_Alerte_trop_tard.BoxRoBackColor
      Else
        txt_Alerte_trop_tard.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1804", "Aucune alerte")
        txt_Alerte_trop_tard.BoxRoBackColor = Color.LemonChiffon
      End If
    Else
      txt_Alerte_trop_tot.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1804", "Aucune alerte")
      txt_Alerte_trop_tot.BoxRoBackColor = Color.LemonChiffon
      txt_Alerte_trop_tard.BoxText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1804", "Aucune alerte")
      txt_Alerte_trop_tard.BoxRoBackColor = Color.LemonChiffon
    End If

    ' The same editability rule as the manual start applies to the manual end.
    If _oPlanning.ModeSaisie = eModeSaisie.Modification And Not _blnModificationRestreinte Then
      dte_Contrainte_Fin_Manuelle.ReadOnly = True
    Else
      dte_Contrainte_Fin_Manuelle.ReadOnly = ClasseGestion.Verrouiller OrElse Not chk_Contrainte_Fin_Manuelle.Checked
    End If

    dte_Contrainte_Fin_Successeurs.ReadOnly = True
    dte_Contrainte_Fin_Reelle.ReadOnly = True

    ' The successor, real and range dates are shown as computed, in read-only boxes.
    dte_Contrainte_Fin_Reelle.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.FinReelle, -1)
    dte_Contrainte_Fin_Successeurs.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.FinSuccesseur, -1)

    dte_Debut_Gamme_Reelle.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.DebutGamme, -1)
    dte_Fin_Gamme_Reelle.BoxDate = ClasseGestion.GetDateContrainte(eTypeContrainte.FinGamme, -1)

  End Sub
#End Region

#Region "Positionne Marqueurs"
  '
  ' Positionne les données du formulaire concernant les marqueurs 
  '---
  Private Sub f_Positionne_Donnees_Formulaire_Marqueurs()
    ' Slots 1 to 10 map to controls MARQUEUR_n, and slots with no control are skipped. The first
    ' marker found in alert colours the tab with its label's BackColor, and later markers in alert
    ' do not change it. For example, with markers 4 and 7 in alert, the tab takes marker 4's
    ' colour.
    Dim iMarqueurActufierEnAlerte As Boolean = False
    Dim ctlCustom As ctlDetailTacheMarqueur
    Dim oEtatMarqueur As claEtatMarqueur
    Dim iIndice As Short

    For iIndice = 1 To 10

      ctlCustom = CType(flp_Marqueurs.Controls.Item("MARQUEUR_" & CStr(iIndice)), ctlDetailTacheMarqueur)
      If Not ctlCustom Is Nothing Then
        oEtatMarqueur = ClasseGestion.ColGestionMarqueurs.GetEtatMarqueur(iIndice)

        ctlCustom.Actualiser(oEtatMarqueur)
        ' Read-only only in Modification mode when Test_Acces_Restreint returns False, the same
        ' rule as the entity pickers.
        ctlCustom.ReadOnly = _ModeSaisie = eModeSaisie.Modification And Not _oPlanning.Utilisateur_Courant.Test_Acces_Restreint()

        If Not iMarqueurActufierEnAlerte AndAlso oEtatMarqueur.EnAlerte Then
          tab_Marqueurs.CouleurSpecifique = ctlCustom.lbl_Information.BackColor
          iMarqueurActufierEnAlerte = True
        End If
      End If


    Next

    ' With no marker in alert, the tab goes back to white.
    If Not iMarqueurActufierEnAlerte Then
      tab_Marqueurs.CouleurSpecifique = Color.White
    End If

  End Sub
#End Region

#Region "Positionne Alerte"

  '
  ' Positionne les données du formulaire concernant les alertes manuelles
  '---
  Private Sub f_Positionne_Donnees_Formulaire_Alerte_Manuelle()

    ' A positive NUM_ALERTE_MANUELLE shows the alert label and uses its colour for both the
    ' editable and the read-only background. Otherwise the box is emptied, with a white editable
    ' and a LemonChiffon read-only background.
    If ClasseGestion.Enregistrement.NUM_ALERTE_MANUELLE > 0 Then
      txt_Alerte_Manuelle.BoxText = ClasseGestion.Enregistrement.LIB_ALERTE_MANUELLE
      txt_Alerte_Manuelle.BoxBackColor = Color.FromArgb(ClasseGestion.GetCouleurAlerte_Manuelle)
      txt_Alerte_Manuelle.BoxRoBackColor = txt_Alerte_Manuelle.BoxBackColor
    Else
      txt_Alerte_Manuelle.BoxText = ""
      txt_Alerte_Manuelle.BoxBackColor = Color.White
      txt_Alerte_Manuelle.BoxRoBackColor = Color.LemonChiffon
    End If

    ' The comment RTF is always loaded, and it can be edited unless modification is restricted.
    txt_Com_Alerte_Manuelle.BoxRtf = ClasseGestion.Enregistrement.LIB_ALERTE_COMMENTAIRE
    txt_Com_Alerte_Manuelle.ReadOnly = _blnModificationRestreinte

  End Sub

  '
  ' Positionne les données du formulaire concernant les alertes système
  '---
  Private Sub f_Positionne_Donnees_Formulaire_Alerte_Systeme()

    Dim bIsAlerteMarqueur As Boolean
    Dim iNumAlerte As Integer
    Dim strAlertes As String = ""
    Dim iNumMarqueur As Integer = -1

    bIsAlerteMarqueur = False

    ' The system alert text is set even when the number is 0. Only its colour depends on a
    ' positive number.
    iNumAlerte = ClasseGestion.Num_Alerte_Cycle
    txt_Alerte_Systeme.BoxText = ClasseGestion.GetLibAlerte_Cycle(iNumAlerte)
    If iNumAlerte > 0 Then
      txt_Alerte_Systeme.BoxRoBackColor = Color.FromArgb(ClasseGestion.Couleur_Alerte_Cycle())
    Else
      txt_Alerte_Systeme.BoxRoBackColor = Color.LemonChiffon
    End If

    ' The manual alert box is recoloured from the trimmed Lib_Alerte_Manuelle, overriding the
    ' colours just set by the manual alert routine. Only the background in use is changed: the
    ' editable one when the box is editable, the read-only one otherwise.
    If Not txt_Alerte_Manuelle.ReadOnly Then ' (Onglet Alertes)
      If ClasseGestion.Lib_Alerte_Manuelle.Trim.Length > 0 Then
        txt_Alerte_Manuelle.BoxBackColor = Color.FromArgb(ClasseGestion.Couleur_Alerte_Manuelle)
      Else
        txt_Alerte_Manuelle.BoxBackColor = Color.White
      End If
    Else
      If ClasseGestion.Lib_Alerte_Manuelle.Trim.Length > 0 Then
        txt_Alerte_Manuelle.BoxRoBackColor = Color.FromArgb(ClasseGestion.Couleur_Alerte_Manuelle)
      Else
        txt_Alerte_Manuelle.BoxRoBackColor = Color.LemonChiffon
      End If
    End If

    ' La couleur de l'onglet Alertes gère par ordre de hierarchie les alertes systemes, alertes manuelles, pas d'alerte
    If (iNumAlerte > 0) Then
      ' A system alert takes priority and gives the tab its colour.
      tab_Alertes.CouleurSpecifique = txt_Alerte_Systeme.BoxRoBackColor
    Else
      ' This reads the text written by f_Positionne_Donnees_Formulaire_Alerte_Manuelle, which
      ' runs before this one, so the tab colour follows the current manual alert text.
      If txt_Alerte_Manuelle.BoxText.Length > 0 Then
        tab_Alertes.CouleurSpecifique = Color.FromArgb(ClasseGestion.Couleur_Alerte_Manuelle)
      Else
        tab_Alertes.CouleurSpecifique = Color.White
      End If
    End If

  End Sub

#End Region

#Region "Positionne Notes"
  '
  ' Rempli le formulaire avec les notes
  '---
  Private Sub f_Positionne_Donnees_Formulaire_Notes()

    ' Notes
    Select Case _oPlanning.Type_Planning
      Case eTypePlanning.Agenda, _
           eTypePlanning.Gantt
        pad_Memo.BoxRtf = ClasseGestion.Notes

      Case eTypePlanning.Cycle
        pad_Memo.BoxRtf = ClasseGestion.Enregistrement.MEMO_TACHE

    End Select
    ' The tab is marked Information when the pad holds text, and None otherwise.
    If String.IsNullOrEmpty(pad_Memo.BoxText) Then
      tab_Notes.TabState = VSCustomTabPage.eTabState.None
    Else
      tab_Notes.TabState = VSCustomTabPage.eTabState.Information
    End If

  End Sub
#End Region

  ' ---------------------------------------------------------------------------- '
  '   GESTION DES MODIFICATIONS :                                                '
  '     -> CONTROLER SI IL Y A EU DES MODIFICATIONS DE SAISIE                    '
  '     -> FAIRE LE PARCOURS INVERSE POUR LIRE LES DONNEES SAISIS                '
  '     -> EFFECTUER LES CONTROLES DE SAISIE DES DONNEES                         '
  '     -> EFFECTUER DES CONTROLES GLOBAUX SUR DES DONNEES SAISIES               '
  '     -> EFFECTUER DES MODIFICATIONS SI INDICATEUR PRESENT ET RAFRAICHIR LE    '
  '        FORMULAIRE                                                            '
  ' ---------------------------------------------------------------------------- '

#Region "Controle_Modification"

#Region "Controle Modifications dans les données du formulaire"
  '
  '   Action : Controle s'il y a eu des modifications dans les données du formulaire
  '   Return : True si des données ont été modifiés, False sinon
  '---
  Protected Overrides Function f_Controle_Modification() As Boolean

    ' Change detection is left entirely to the task object, which tracks its own edits.
    Return ClasseGestion.Controle_Modifications()

  End Function
#End Region

#End Region

#End Region

  Private Sub Formulaire_Initialise_Controles()
  End Sub

  ' ---------------------------------------------------------------------------- '
  '                            PARTIE EVENEMENTIELLE                             '
  ' ---------------------------------------------------------------------------- '
End Class
