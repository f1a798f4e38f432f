' Drives the task detail form's interactive side: pickers open technical element dialogs or push
' codes into ClasseGestion, and marker row controls are built from the marker configuration and
' react to clicks and deactivation. Marker actions go through ClasseGestion.ColGestionMarqueurs,
' then recompute dates and refresh the marker, time constraint and system alert sections.
' _FormulaireCharge is set at the end of every Activated event and gates the marker handlers and
' the first-activation selection reset. Navigation saves the current task, then unloads it and
' loads the requested id, rebinding the navigation control to the reloaded ClasseGestion.
Imports System.Windows.Forms
Imports DirectPlanning.AppLayer
Imports System.Math

Partial Public Class frmDetailTache
    Inherits frmAdvDetailRoot

    Public Delegate Sub DeplacementEventHandler(ByRef sender As Object, ByRef e As DeplacementEventArgs)
    Public Delegate Sub Deplacement_Tache_ModifieeEventHandler(ByRef sender As Object, ByRef e As DeplacementEventArgs)

#Region "Gestion Affichage"
    ''' <summary>
    ''' The sender picker's Tag holds the technical element number as an Integer, and the detail
    ''' opens read-only; the dialog result is ignored and the dialog is disposed in every case.
    ''' </summary>
    Private Sub f_Affiche_Code_Element_Technique(ByRef sender As Object, ByVal e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelle)
        Dim dlgDetail As frmDetailElementTech
        ' A blank or whitespace-only code opens nothing.
        If e.Code.Trim.Length > 0 Then
            dlgDetail = New frmDetailElementTech(_oBag, _oPlanning, Nothing, New claPaletteDP())
            dlgDetail.Formulaire_Configurer(eModeSaisie.Visualisation, CType(CType(sender, CalreVo.Controls.VsCodeLibellePicker).Tag, Integer), e.Code)
            If dlgDetail.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            End If
            dlgDetail.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Writes the picker's current code to the element numbered by its Tag; ignored while
    ''' _blnActionEnCours is set.
    ''' </summary>
    Private Sub f_Changement_Code_Element_Technique(ByRef sender As Object, ByRef e As System.EventArgs)
        If Not _blnActionEnCours Then
            Me.ClasseGestion.set_Code_Element_Technique(CType(CType(sender, CalreVo.Controls.VsCodeLibellePicker).Tag, Integer), CType(sender, CalreVo.Controls.VsCodeLibellePicker).GetCode())
        End If
    End Sub
    Private Sub f_Demande_Filtrage_Element_Technique(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCodeLibelleFiltrage)
    End Sub
    ' Fonction qui permet de créer un nouveau élément technique.
    Private Function f_Affiche_Nouvel_Element_Technique(ByRef p_strCode As String, ByRef p_strLib As String, ByVal p_NumElement As Integer) As Boolean

        ' Returns True and fills p_strCode and p_strLib by reference only when
        ' Formulaire_Configurer succeeds and the dialog ends with OK; otherwise both are left
        ' untouched and False is returned.
        Dim dlgDetail As frmDetailElementTech
        dlgDetail = New frmDetailElementTech(_oBag, _oPlanning, Nothing, New claPaletteDP())
        Dim bRes As Boolean = False
        dlgDetail.Masque_Suivant = True
        If dlgDetail.Formulaire_Configurer(eModeSaisie.Creation, p_NumElement, Nothing) Then
            If dlgDetail.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                p_strCode = dlgDetail.ClasseGestion.Code
                p_strLib = dlgDetail.ClasseGestion.Libelle
                bRes = True
            End If
        End If
        ' Disposal runs on every path, including when configuration fails and the dialog is never
        ' shown.
        dlgDetail.Dispose()
        dlgDetail = Nothing
        Return bRes
    End Function

#End Region
#Region "Méthodes privées"
    ''' <summary>
    ''' Builds one row control for each marker numbered 1 to 10 that has a configuration row with a
    ''' non-blank label; missing rows and blank labels are skipped, and the tab is hidden when none
    ''' qualify.
    ''' </summary>
    Private Sub Formulaire_Initialise_Marqueur()
        Dim NbMarqueur As Int16
        NbMarqueur = 0
        Dim drMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow
        For Num_Marqueur As Integer = 1 To 10
            drMarqueur = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(Num_Marqueur)
            If drMarqueur IsNot Nothing Then
                If drMarqueur.LABEL_MARQUEUR.Trim.Length > 0 Then
                    NbMarqueur += 1
                    Dim ctlMarqueur As New ctlDetailTacheMarqueur(drMarqueur)

                    ' Sizes scale with the form; for example a _YScaleFactor of 1.25 gives a
                    ' height of 30, and an _XScaleFactor of 1.25 puts the note column at 292.5.
                    ctlMarqueur.Height = CInt(24 * _YScaleFactor)
                    ctlMarqueur.Width = tab_Marqueurs.Width
                    ctlMarqueur.Position_Note = 234 * _XScaleFactor
                    ctlMarqueur.Position_Link = 250 * _XScaleFactor
                    ctlMarqueur.Position_Information = 450 * _XScaleFactor
                    ' Shading follows the count of displayed rows, not the marker number: if
                    ' marker 2 is skipped, marker 3 becomes the second row and is shaded.
                    If NbMarqueur Mod 2 = 0 Then
                        ctlMarqueur.BackColor = SystemColors.ControlLight
                    End If
                    flp_Marqueurs.Controls.Add(ctlMarqueur)
                    AddHandler ctlMarqueur.ClickMarqueur, AddressOf evt_ClickMarqueur
                    AddHandler ctlMarqueur.DesactiveMarqueur, AddressOf evt_DesactiveMarqueur
                End If
            End If
        Next
        If NbMarqueur = 0 Then
            tab_Marqueurs.Visible = False
        Else
            tab_Marqueurs.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Uses the same filter as Formulaire_Initialise_Marqueur, so the count equals the number of
    ''' row controls built there.
    ''' </summary>
    Private Function f_GeNombreMarqueurs() As Integer
        Dim nb As Int16 = 0
        For Num_Marqueur As Integer = 1 To 10
            Dim drMarqueur As dsConfigMarqueur.CONFIG_MARQUEURRow
            drMarqueur = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(Num_Marqueur)
            If drMarqueur IsNot Nothing Then
                If drMarqueur.LABEL_MARQUEUR.Trim.Length > 0 Then
                    nb += 1
                End If
            End If
        Next
        Return nb
    End Function
    Private Sub evt_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache)
        If _FormulaireCharge Then
            ' Simple markers toggle in place; any other marker opens frmDetailMarqueur. The locked
            ' test is Visualisation mode without Acces_Restreint.
            If Me.ClasseGestion.ColGestionMarqueurs.EstMarqueurSimple(CType(e.Num_Marqueur, Int16)) Then
                'Si le planning est en affichage verrouillé.
                If _oPlanning.ModeSaisie = eModeSaisie.Visualisation And Not _oPlanning.Acces_Restreint Then
                    ' Leaving here also skips the display refresh at the end of the handler.
                    Exit Sub
                End If
                'On bascule l'état du marqueur.
                Me.ClasseGestion.ColGestionMarqueurs.Basculer_Activation_Marqueur(CType(e.Num_Marqueur, Int16))
                ' Any marker change sets _Modif_Marqueur and triggers
                ' Calcul_Date_Plus_Tot_Marqueurs before the sections are redrawn.
                _Modif_Marqueur = True
                Me.ClasseGestion.Calcul_Date_Plus_Tot_Marqueurs()
            Else
                Dim eEtat_Marqueur As claEtatMarqueur
                Dim eTypeSaisie As eModeSaisie
                'Si le planning est en affichage verrouillé.
                If _oPlanning.ModeSaisie = eModeSaisie.Visualisation And Not _oPlanning.Acces_Restreint Then
                    'On récupère l'état du marqueur.
                    eEtat_Marqueur = Me.ClasseGestion.ColGestionMarqueurs.GetEtatMarqueur(CType(e.Num_Marqueur, Int16))
                    'Si le marqueur est inactif, on ne fait rien.
                    If Not eEtat_Marqueur.Actif Then Exit Sub
                    ' In locked display, an active marker opens editable only when the current
                    ' user's Test_Acces_Restreint is true; otherwise it opens read-only.
                    If _oPlanning.Utilisateur_Courant.Test_Acces_Restreint Then
                        eTypeSaisie = eModeSaisie.Modification
                    Else
                        eTypeSaisie = eModeSaisie.Visualisation

                    End If
                Else
                    ' Outside locked display the marker dialog always opens in modification mode.
                    eTypeSaisie = eModeSaisie.Modification
                End If


                Dim dlgDetailMarqueur As New frmDetailMarqueur(_oBag, _oPlanning, Nothing)
                dlgDetailMarqueur.Formulaire_Configurer(eTypeSaisie, Me.ClasseGestion, CType(e.Num_Marqueur, Int16))
                ' Only an OK result counts as a change; the dialog's Actualise_Planning
                ' additionally sets _blnActualiseAffichage.
                If dlgDetailMarqueur.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    _Modif_Marqueur = True
                    Me.ClasseGestion.Calcul_Date_Plus_Tot_Marqueurs()
                    If dlgDetailMarqueur.Actualise_Planning Then
                        _blnActualiseAffichage = True
                    End If
                End If
                dlgDetailMarqueur.Dispose()
            End If
            ' Reached after either branch unless an early exit was taken; the detail control is
            ' refreshed before the three form sections that are filled from it.
            Me._ctlDetailTache.Actualise_Affichage(eTypeActualisation.Marqueur)
            Me.f_Positionne_Donnees_Formulaire_Marqueurs()
            Me.f_Positionne_Donnees_Formulaire_Contraines_Horaires()
            Me.f_Positionne_Donnees_Formulaire_Alerte_Systeme()
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Unlike a click, deactivation has no locked-display check and always marks the markers as
    ''' modified.
    ''' </summary>
    Private Sub evt_DesactiveMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache)
        If _FormulaireCharge Then
            ' Focus moves to the next control before the marker is deactivated.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

            Me.ClasseGestion.ColGestionMarqueurs.Desactiver_Marqueur(CType(e.Num_Marqueur, Int16))

            _Modif_Marqueur = True
            Me.ClasseGestion.Calcul_Date_Plus_Tot_Marqueurs()

            Me._ctlDetailTache.Actualise_Affichage(eTypeActualisation.Marqueur)

            Me.f_Positionne_Donnees_Formulaire_Marqueurs()
            Me.f_Positionne_Donnees_Formulaire_Contraines_Horaires()
            Me.f_Positionne_Donnees_Formulaire_Alerte_Systeme()
            Me.Refresh()
        End If
    End Sub

#End Region
#Region "Evenements"
    Private Sub frmDetailTache_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Dim intNumIndex As Integer
        ' L'onglet de tab_Technique est tab_Technique lui-même (GetTabPageOfComponent de Mono
        ' part de son parent et ne trouve aucun onglet)
        If Me.tab_Technique.Visible And Not CType(Me.tab_Technique, System.Windows.Forms.TabPage).Visible Then
            ' The page is reinserted at OriginalIndex only when neither that slot nor the one
            ' before already holds it, and only when the loaded resource has at least one active
            ' technical element.
            If Me.ctl_Onglets.TabPages(Me.tab_Technique.OriginalIndex) IsNot Nothing Then
                If Me.ctl_Onglets.TabPages(Me.tab_Technique.OriginalIndex - 1).Name <> "tab_Technique" Then
                    If Me.ctl_Onglets.TabPages(Me.tab_Technique.OriginalIndex).Name <> "tab_Technique" Then
                        If Me.ClasseGestion.Ressource.EstCharger Then
                            If Me.ClasseGestion.Ressource.Elements_Techniques_Actifs.Count > 0 Then
                                CType(Me.tab_Technique, System.Windows.Forms.TabPage).Visible = True
                                intNumIndex = Me.tab_Technique.OriginalIndex
                                Me.ctl_Onglets.TabPages.Insert(intNumIndex, tab_Technique)
                            End If
                        End If

                    End If
                End If

            End If

        End If

        Dim intSelection, intRang As Integer

        ' Runs once, on the first activation: every entity picker (ENTITE_TACHE and ENTITE_1 to
        ' ENTITE_10) is cleared, then one is selected. With _intSelectionCourante = 3 and ENTITE_3
        ' present, only ENTITE_3 is selected and checked; with 0, or when that picker is absent,
        ' ENTITE_TACHE is used.
        If Not _FormulaireCharge Then
            intSelection = Me._intSelectionCourante

            If CType(Me.flp_Entites.Controls.Item("ENTITE_TACHE"), CalreVo.Controls.VsCodeLibellePicker) IsNot Nothing Then
                CType(Me.flp_Entites.Controls.Item("ENTITE_TACHE"), CalreVo.Controls.VsCodeLibellePicker).Selectionner = False
                CType(Me.flp_Entites.Controls.Item("ENTITE_TACHE"), CalreVo.Controls.VsCodeLibellePicker).BackColor = SystemColors.Control
            End If
            For intRang = 1 To 10
                If CType(Me.flp_Entites.Controls.Item("ENTITE_" & intRang), CalreVo.Controls.VsCodeLibellePicker) IsNot Nothing Then
                    CType(Me.flp_Entites.Controls.Item("ENTITE_" & intRang), CalreVo.Controls.VsCodeLibellePicker).Selectionner = False
                    CType(Me.flp_Entites.Controls.Item("ENTITE_" & intRang), CalreVo.Controls.VsCodeLibellePicker).BackColor = SystemColors.Control
                End If
            Next
            If intSelection <> 0 And Me.flp_Entites.Controls.Item("ENTITE_" & intSelection) IsNot Nothing Then
                CType(Me.flp_Entites.Controls.Item("ENTITE_" & intSelection), CalreVo.Controls.VsCodeLibellePicker).Selectionner = True
                CType(Me.flp_Entites.Controls.Item("ENTITE_" & intSelection), CalreVo.Controls.VsCodeLibellePicker).SetCheck()
            ElseIf Me.flp_Entites.Controls.Item("ENTITE_TACHE") IsNot Nothing Then
                CType(Me.flp_Entites.Controls.Item("ENTITE_TACHE"), CalreVo.Controls.VsCodeLibellePicker).Selectionner = True
                CType(Me.flp_Entites.Controls.Item("ENTITE_TACHE"), CalreVo.Controls.VsCodeLibellePicker).SetCheck()
            End If
        End If


        ' Set on every activation, so later activations skip the reset above and marker handlers
        ' start responding.
        Me._FormulaireCharge = True

    End Sub
    Private Sub frmDetailTache_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            ' Detaches the handlers wired to the detail control and, through f_RemoveHandler, the
            ' four handler groups, then drops both control references; any exception is swallowed
            ' so closing proceeds.
            RemoveHandler _ctlDetailTache.Change_Verrou, AddressOf Verrouillage_Tache
            RemoveHandler _ctlDetailTache.Change_Planifier, AddressOf Planification_Tache
            RemoveHandler _ctlDetailTache.Change_Code_Ressource, AddressOf Change_Code_Ressource
            RemoveHandler _ctlDetailTache.Change_Code_Activite, AddressOf Change_Code_Activite
            RemoveHandler _ctlDetailTache.ClickMarqueur, AddressOf evt_ClickMarqueur

            f_RemoveHandler("Element_Technique")
            f_RemoveHandler("Entite")
            f_RemoveHandler("Marqueur")
            f_RemoveHandler("Parametres")
            _ctlDetailTache = Nothing
            _ctlDetailQuantite = Nothing

        Catch

        End Try

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first, then each message is also offered to the navigation
        ' control's PreProcessMessage while the form and that control are alive and the control
        ' has a handle.
        MyBase.WndProc(m)
        If Not Me.Disposing AndAlso Not Me.IsDisposed AndAlso Not Me.CtlDetailTacheNavigation1 Is Nothing AndAlso Me.CtlDetailTacheNavigation1.Handle <> IntPtr.Zero AndAlso Not Me.CtlDetailTacheNavigation1.IsDisposed Then
            Me.CtlDetailTacheNavigation1.PreProcessMessage(m)
        End If
    End Sub

    Private Sub frmDetailTache_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Key releases on the form are forwarded to the navigation control.
        CtlDetailTacheNavigation1.myKeyUp(e)
    End Sub
    Private Sub CtlDetailTacheNavigation1_Deplacement(ByRef sender As Object, ByRef e As DeplacementEventArgs) Handles CtlDetailTacheNavigation1.Deplacement
        ' A negative id cancels the move. Otherwise Formulaire_Saisie_Enregistrer(True) runs
        ' first, and a Cancel answer cancels the move and keeps the current task. When the save is
        ' not cancelled and a task is loaded, Deplacement_Tache_Modifiee reports the current
        ' Identifiant with the move's type and destination.
        If e._lngIdTache > -1 Then
            If Formulaire_Saisie_Enregistrer(True) = MsgBoxResult.Cancel Then
                e._eCancel = True
                Exit Sub
            Else
                '' ici traiter le planning original
                If Me.ClasseGestion IsNot Nothing AndAlso Me.ClasseGestion.EstCharger Then
                    'Declencher l'événement qui permettra au client de synchroniser la vue principale
                    RaiseEvent Deplacement_Tache_Modifiee(Me, New DeplacementEventArgs(e._eType, e._eDestination, Me.ClasseGestion.Identifiant, False))
                End If
            End If
        Else
            e._eCancel = True
            Exit Sub
        End If
        ' The current task is cancelled and unloaded before the new id is loaded. If Charger
        ' fails, none of the rebinding below runs.
        Me.ClasseGestion.Annuler()
        Me.ClasseGestion.Decharger()

        If Me.ClasseGestion.Charger(e._lngIdTache) Then
            ' Deplacement is raised with the same arguments received from the navigation control.
            RaiseEvent Deplacement(Me, e)
            ' The argument is False only when the move type is Gamme.
            Me.ClasseGestion.Determine_Position_Gamme(e._eType <> eDeplacementType.Gamme)
            Me.CtlDetailTacheNavigation1.ClasseGestion = Me.ClasseGestion
            Me.CtlDetailTacheNavigation1.SetGamme(Me.ClasseGestion.Gamme)
            Me.CtlDetailTacheNavigation1.Activer_Controles_Gamme()
            Me.CtlDetailTacheNavigation1.Activer_Controles_Ressource()
            ' Range controls are shown for every planning type except MonoTache_non_ressource.
            Me.CtlDetailTacheNavigation1.Afficher_Controles_Gamme(Me._oPlanning.Type_Planning <> eTypePlanning.MonoTache_non_ressource)

            Me.Formulaire_Actualise_Affichage(eTypeActualisation.All)
            ' The newly loaded task starts with _SaisieEnregistree cleared.
            Me._SaisieEnregistree = False
        End If
    End Sub

#End Region

End Class
