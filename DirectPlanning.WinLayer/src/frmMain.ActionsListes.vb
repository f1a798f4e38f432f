#Region "Imports"

Imports System.Linq
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports CalreVo.Kernel
Imports DirectPlanning.WinLayer.Internals
Imports DirectPlanning.AppLayer
#End Region

Partial Public Class frmMain
    Inherits RibbonForm

    'Données


    ' Private Variables

    ''' <summary>
    ''' CALLED BY - formulaire - bouton RECHERCHER
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Action_Rechercher_Taches(Optional ByVal p_ZoneDonnee As claZoneDonnee = Nothing, Optional ByVal p_strCode As String = "")

        'Variables
        Dim strContexte As String = "1"

        Dim nModeSaisie As eModeSaisie

        ' The task list window is closed first. Action_Lister_Taches closes the search window in
        ' the same way, so the two list windows are never open together.
        f_Liste_Tache_Fermer()

        ' ZoneDonnee_Forcee and Code_Force are set only when the window is created. A forced data
        ' zone therefore needs a fresh window. Likewise, a window still holding a forced zone is
        ' dropped on a plain call, so an ordinary search never inherits that filter.
        If p_ZoneDonnee IsNot Nothing Then
            ' Effacement de la liste de recherche au cas ou elle contiendrait un code de marqueur
            f_Recherche_Tache_Fermer()
        ElseIf _frmRechercheTaches IsNot Nothing AndAlso _frmRechercheTaches.ZoneDonnee_Forcee IsNot Nothing Then
            ' Fermeture de la fenetre tout de suite car elle contient une forcage sur une 
            f_Recherche_Tache_Fermer()
        End If

        ' An existing search window is reused as long as it is not disposed. The else branch only
        ' refreshes the context and brings the window forward, and it keeps the filters already
        ' shown.
        If _frmRechercheTaches Is Nothing OrElse _frmRechercheTaches.IsDisposed Then
            _frmRechercheTaches = New frmDetailListeParametrable(_oBag, _oPlanning, Nothing)
            If _frmGantt IsNot Nothing Then _frmRechercheTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif

            ' The search window takes only two modes: Consultation is kept and every other mode
            ' becomes Transactionnel. Unlike the list window, no role is checked here.
            If _oPlanning.ModeSaisie = eModeSaisie.Consultation Then
                nModeSaisie = eModeSaisie.Consultation
            Else
                nModeSaisie = eModeSaisie.Transactionnel
            End If

            _frmRechercheTaches.ZoneDonnee_Forcee = p_ZoneDonnee
            _frmRechercheTaches.Code_Force = p_strCode

            'On restaure les valeurs par defaut de l'utilisateur s'il y en a
            _frmRechercheTaches.Left = _oPlanning.Utilisateur_Courant.GetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache.Left)
            _frmRechercheTaches.Top = _oPlanning.Utilisateur_Courant.GetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache.Top)
            _frmRechercheTaches.Width = _oPlanning.Utilisateur_Courant.GetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache.Width)
            _frmRechercheTaches.Height = _oPlanning.Utilisateur_Courant.GetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache.Height)

            'on verifie si le point de coordonnées enregistré dans la base de registre correspond à un ecran existant
            Dim existeDansLeVirutelEcran As Boolean = False
            ' Only the top-left corner is tested. A window saved on a monitor that has since been
            ' disconnected would otherwise open off-screen.
            For Each oEcran As Screen In Screen.AllScreens
                If oEcran.Bounds.Contains(New Drawing.Point(_frmRechercheTaches.Left, _frmRechercheTaches.Top)) Then
                    existeDansLeVirutelEcran = True
                    Exit For
                End If
            Next
            ' -1 marks a position that was never saved or is no longer valid. A window whose
            ' top-left corner lies on no current screen gets the same treatment and is centred.
            If Not existeDansLeVirutelEcran Then _frmRechercheTaches.Left = -1
            If _frmRechercheTaches.Left = -1 Then
                'la position de la fenetre n'a pas été enregistré dans la base de registre ou elle est incohérente, on la centre au milieu de l'ecran
                _frmRechercheTaches.Left = 0
                _frmRechercheTaches.Top = 0
                _frmRechercheTaches.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Else
                ' Si L'utilisateur a relâché proche ou sur une border alors la position definie par WinForms et donc instruction precedente ne fonctionne pas
                _frmRechercheTaches.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            End If

            _frmRechercheTaches.WindowState = _oPlanning.Utilisateur_Courant.GetPreferenceFenetreRechercheTache(eCleSysRegistreUtilisateur_Fenetre_Recherche_Tache.WindowState)
            ' A window restored as minimized would open out of sight, so a saved Minimized state
            ' becomes Normal.
            If _frmRechercheTaches.WindowState = FormWindowState.Minimized Then _frmRechercheTaches.WindowState = FormWindowState.Normal

            If _frmRechercheTaches.Formulaire_Configurer(True, nModeSaisie, False, False, -1) Then
                If Not rbcAccueil_Contexte.Selected_Item Is Nothing Then
                    strContexte = rbcAccueil_Contexte.Selected_Value
                End If
                ' Il se peut que le formulaire ait appliqué un filtre pointant sur une zone de donnée et lanceé cette procedure
                ' Donc selextionner automatiquement seonn evidence la zone de données ce qui ajoute en parametre
                f_Recherche_Tache_Agencer_MAJ_Evidence(strContexte)

                ' The form's Last_WindowState takes precedence over the saved preference applied
                ' above.
                _frmRechercheTaches.WindowState = _frmRechercheTaches.Last_WindowState

                _strNomListeRechercheCourante = _frmRechercheTaches.Nom_Liste
                _frmRechercheTaches.Show()

            Else
                ' After a failed configuration the field is cleared, so the next call builds a new
                ' window instead of reusing one that is half set up.
                _frmRechercheTaches = Nothing
            End If
        Else
            If Not rbcAccueil_Contexte.Selected_Item Is Nothing Then
                ' Il se peut que le formulaire ait appliqué un filtre pointant sur une zone de donnée et lanceé cette procedure
                ' Donc selextionner automatiquement seonn evidence la zone de données ce qui ajoute en parametre
                strContexte = rbcAccueil_Contexte.Selected_Value
            End If
            f_Recherche_Tache_Agencer_MAJ_Evidence(strContexte)

            ' A minimized window is restored to its last state; any other window is shown again.
            ' It is brought to the front in both cases.
            If _frmRechercheTaches.WindowState = FormWindowState.Minimized Then
                _frmRechercheTaches.WindowState = _frmRechercheTaches.Last_WindowState
            Else
                _frmRechercheTaches.Show()
            End If

            _frmRechercheTaches.BringToFront()
            _strNomListeRechercheCourante = _frmRechercheTaches.Nom_Liste

        End If

        Configuration_Menu_Charger_Criteres_Rapides()

        ' Checked again because the window may have been cleared when configuration failed. The
        ' quick criteria menu above is reloaded on every path, including that one.
        If Not _frmRechercheTaches Is Nothing Then
            _frmRechercheTaches.BringToFront()
        End If


    End Sub


    ''' <summary>
    ''' CALLED BY - formulaire - bouton GESTION MARQUEUR
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Action_Lister_Taches(ByVal p_Id_Liste As Integer)

        'Variables
        Dim strContexte As String = "1"

        Dim nModeSaisie As eModeSaisie

        'Fermeture des autres liste
        f_Recherche_Tache_Fermer()
        ' A previous list window is never reused. It is closed and disposed, and a new one is
        ' built for p_Id_Liste.
        If Not _frmListeTaches Is Nothing Then
            ' Fermeture des autres listes
            _frmListeTaches.Close()
            _frmListeTaches.Dispose()
            _frmListeTaches = Nothing
        End If

        _frmListeTaches = New frmDetailListeParametrable(_oBag, _oPlanning, Nothing)
        If _frmGantt IsNot Nothing Then _frmListeTaches.AffichageActif = _frmGantt.FormStatus.AffichageActif

        ' Editing requires a planning that is neither in consultation nor restricted, and a user
        ' who is Expert or holds the DirectPlanning role. Anyone else opens the list read-only.
        If Not Me.Planning_Consultation AndAlso Not Me.Planning_Restreint AndAlso _
           (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
            _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.DirectPlanning)) Then
            nModeSaisie = eModeSaisie.Transactionnel
        Else
            nModeSaisie = eModeSaisie.Consultation
        End If

        _frmListeTaches.StartPosition = FormStartPosition.CenterScreen
        _frmListeTaches.Portee_Forcee = ePorteeRessource.TAUCUNE 'Permet de forcer la portée de recherche, on veut un portée ultime (aucune)
        _frmListeTaches.Code_Force = "" 'Permet de forcer l'affichage d'un marqueur donc on annule le forcage
        '
        If _frmListeTaches.Formulaire_Configurer(False, nModeSaisie, False, True, p_Id_Liste) = True Then

            If Not rbcAccueil_Contexte.Selected_Item Is Nothing Then
                ' Il se peut que le formulaire ait appliqué un filtre pointant sur une zone de donnée et lanceé cette procedure
                ' Donc selextionner automatiquement seonn evidence la zone de données ce qui ajoute en parametre
                strContexte = rbcAccueil_Contexte.Selected_Value
            End If
            f_Recherche_Tache_Agencer_MAJ_Evidence(strContexte)

            _strNomListeRechercheCourante = _frmListeTaches.Nom_Liste
            _frmListeTaches.Show()

        Else
            _frmListeTaches = Nothing
        End If

        'on met à jour les élements de l'IHM
        Configuration_Menu_Charger_Criteres_Rapides()
        If Not _frmListeTaches Is Nothing Then
            _frmListeTaches.BringToFront()
        End If

    End Sub


    ''' <summary>
    ''' LANCE L'EDITION D'UNE LISTE
    ''' </summary>
    ''' <param name="p_ZoneDonnee"></param>
    ''' <remarks></remarks>
    Public Sub Action_Lister_Donnees(ByVal p_ZoneDonnee As claZoneDonnee)
        ' p_ZoneDonnee must not be Nothing. A TypeDonnee that matches no case does nothing. Only
        ' entities and technical elements receive NumDonnee, and operations open with no machine
        ' filter.
        Select Case p_ZoneDonnee.TypeDonnee
            Case "GROUPE_RESSOURCE"
                Action_Lister_Groupe_Ressources()

            Case "RESSOURCE"
                Action_Lister_Ressources()

            Case "ENTITE"
                Action_Lister_Entites(p_ZoneDonnee.NumDonnee)

            Case "ELEMENT_TECHNIQUE"
                Action_Lister_Elements_Techniques(p_ZoneDonnee.NumDonnee)

            Case "OPERATION"
                Action_Lister_Operations()

        End Select
    End Sub

    ''' <summary>
    ''' Called by: panDonnees_EntiteListe.initialiser
    ''' Called by: menuDonnees_EntiteListe. MenuItem_Nouveau/2/3
    ''' </summary>
    ''' <remarks>La recherche (collection de ressources concernées)
    ''' se fait parmi toutes les ressources sans restriction</remarks>
    Public Sub Action_Lister_Entites(ByVal p_Num_Entite As Integer)

        'on controle de l'entité n'est pas dèjà utilisée (si oui on la recharge pas)
        Dim oAppEntite As New claAppGestionConfigEntite(_oBag, _oPlanning)
        oAppEntite.Lecture_Seule = True
        ' The entity is loaded read-only as a check. If Charger fails, the method returns before
        ' the cursor changes or any form opens.
        If Not oAppEntite.Charger(p_Num_Entite) Then Exit Sub
        'on charge l'entité

        'on affiche le formulaire
        Me.Cursor = Cursors.WaitCursor
        Dim frmEntite As New frmListeEntites(_oBag, _oPlanning)
        ' Entity editing is tied to the Administrateur role. The other data lists use
        ' GroupeRessources.
        If Not Me.Planning_Consultation And Not Me.Planning_Restreint And _
              (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
               _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Administrateur)) _
          Then
            ' On est pas en mode consultation OK
            frmEntite.Formulaire_Configurer(eModeSaisie.Transactionnel, p_Num_Entite)
        Else
            ' On est en mode consultation OK
            frmEntite.Formulaire_Configurer(eModeSaisie.Consultation, p_Num_Entite)
        End If
        Me.Cursor = Cursors.Default

        If frmEntite.ShowDialog(Me) = DialogResult.OK Then
            If Me.Planning_Consultation = False Then
                ' Refreshed only on OK and outside consultation. The key joins the type and the
                ' number, for example entity 12 gives "ENTITE_12".
                Me.MDI_Raffraichir_Donnees("ENTITE_" & p_Num_Entite)
            End If
        End If

        ' The entity loaded for the check is unloaded whatever the dialog returned.
        oAppEntite.Decharger()
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        frmEntite.Dispose()
        frmEntite = Nothing

    End Sub

    ''' <summary>
    ''' Called by: menuDonnees_ElementTechniqueListe.MenuItem_Nouveau
    ''' Called by: menuDonnees_ElementTechniqueListe.MenuItem_ModifierAfficher
    ''' </summary>
    ''' <remarks>La recherche (collection de ressources concernées)
    ''' se fait parmi toutes les ressources sans restriction</remarks>
    Public Sub Action_Lister_Elements_Techniques(ByVal p_Num_Element As Integer)

        'on affiche le formulaire
        Me.Cursor = Cursors.WaitCursor
        Dim frmElementTechniques As New frmListeElementTechniques(_oBag, _oPlanning)
        If Not Me.Planning_Consultation And Not Me.Planning_Restreint And _
              (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
               _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GroupeRessources)) _
          Then
            ' On est pas en mode consultation OK
            frmElementTechniques.Formulaire_Configurer(eModeSaisie.Transactionnel, p_Num_Element)
        Else
            ' On est en mode consultation OK
            frmElementTechniques.Formulaire_Configurer(eModeSaisie.Consultation, p_Num_Element)
        End If
        Me.Cursor = Cursors.Default

        If frmElementTechniques.ShowDialog(Me) = DialogResult.OK Then
        End If

        ' The refresh depends on Actualise_Planning reported by the form, not on the dialog
        ' result.
        If Not Planning_Consultation Then
            If frmElementTechniques.Actualise_Planning Then
                MDI_Raffraichir_Donnees("ELEMENT_TECHNIQUE_" & p_Num_Element)
            End If
        End If

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        frmElementTechniques.Dispose()
        frmElementTechniques = Nothing

    End Sub
    ''' <summary>
    ''' Called by: (devenu inutile) panDonnees_RessourceListe.initialiser
    ''' Called by: menuDonnees_Liste.MenuItem_RessourcesListe_Click
    ''' Called by: (devenu inutile) menuDonnees_RessourceListe.MenuItem_Nouveau/2/3
    ''' </summary>
    ''' <remarks>La recherche (collection de ressources concernées)
    ''' se fait parmi toutes les ressources sans restriction car on veut afficher uniquement
    ''' les cellules des groupes de ressources dont on est éventuellement en charge + cellules vides</remarks>
    Public Sub Action_Lister_Ressources()

        Dim blnGelePlanning_MAJ As Boolean

        'on affiche le formulaire
        Me.Cursor = Cursors.WaitCursor
        Dim frmRessource As New frmListeRessources(_oBag, _oPlanning)
        If Not Me.Planning_Consultation And Not Me.Planning_Restreint And _
             (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
              _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GroupeRessources)) _
         Then
            frmRessource.Formulaire_Configurer(eModeSaisie.Transactionnel, "")    ' On est pas en mode consultation OK
        Else
            frmRessource.Formulaire_Configurer(eModeSaisie.Consultation, "")    ' On est en mode consultation OK
        End If
        Me.Cursor = Cursors.Default

        If frmRessource.ShowDialog(Me) = DialogResult.OK Then

        End If

        ' The activity-resource rows of dsActivite are replaced by those of dsActiviteRessource
        ' after every dialog, in every mode and whatever the result. Clear comes first so that
        ' removed rows do not survive the Merge.
        _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
        _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy())

        If Not Me.Planning_Consultation Then
            ' Modified tasks are pushed and the change history is then erased. Undo cannot cross a
            ' resource change that refreshed the planning.
            If frmRessource.Actualise_Planning Then

                'Tentative de gel du planning
                If Not _Application_Gelee Then
                    Me.Formulaire_Geler_Application(True)
                    blnGelePlanning_MAJ = True
                End If

                'Inisutur de l'avancement
                _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2167", "Actualisation des données")
                _oBag.Progression.Start()


                ' Progression
                _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2168", "Modification des tâches"))

                ' MAJ des tâches modidiées
                MDI_Mettre_A_Jour_Taches_Modifiees()

                ' Reinitialiser les historiqule des modifs
                _oPlanning.Historique.Effacer_Tout()

                'Progression
                _oBag.Progression.Stop()

                'Degel eventuel du planning
                If blnGelePlanning_MAJ Then Me.Formulaire_Geler_Application(False)

                MDI_Raffraichir_Donnees("RESSOURCE")
            End If
        End If

        Configuration_Menu_Donnees()
        Configuration_Menu_Charger_Criteres_Rapides()
        Configuration_Menu_Rapide()

        frmRessource.Dispose()
        frmRessource = Nothing

    End Sub

    ''' <summary>
    ''' Called by: (devenu inutile) panDonnees_GroupeRessourceListe.initialiser
    ''' Called by: menuDonnees_Liste.MenuItem_GroupeRessourcesListe_Click
    ''' Called by: (devenu inutile) menuDonnees_GroupeRessourceListe.MenuItem_Nouveau/2/3
    ''' </summary>
    ''' <remarks>La recherche (collection de groupes concernés)
    ''' se fait parmi les groupes de ressources "autorisés" par le niveau de l'utilisateur
    ''' mais pas parmi touts les groupes ou ceux auquel on appartient car on veut afficher uniquement
    ''' les cellules des groupes de ressources dont on est en charge + cellules vides</remarks>
    Public Sub Action_Lister_Groupe_Ressources()

        Dim blnGelePlanning_MAJ As Boolean

        'on affiche le formulaire
        Me.Cursor = Cursors.WaitCursor
        Dim frmGroupeRessource As New frmListeGroupes_Ressources(_oBag, _oPlanning)
        If Not Me.Planning_Consultation And Not Me.Planning_Restreint AndAlso _
            (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
            _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GroupeRessources)) _
        Then
            frmGroupeRessource.Formulaire_Configurer(eModeSaisie.Transactionnel)    ' On est pas en mode consultation OK
        Else
            frmGroupeRessource.Formulaire_Configurer(eModeSaisie.Consultation)    ' On est en mode consultation OK
        End If
        Me.Cursor = Cursors.Default

        If frmGroupeRessource.ShowDialog(Me) = DialogResult.OK Then
            If Me.Planning_Consultation = False Then
                ' Mise a jour
            End If
        End If

        ' Group rows are resynchronised from dsGroupeRessource after every dialog, before the
        ' decision whether to refresh the planning.
        _oPlanning.dsRessource.GROUPE_RESSOURCE.Clear()
        _oPlanning.dsRessource.GROUPE_RESSOURCE.Merge(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE)

        ' Refresh only when the form reports a planning change and the planning is not in
        ' consultation.
        If Me.Planning_Consultation = False AndAlso frmGroupeRessource.Actualise_Planning Then

            'Tentative de gel du planning
            If Not _Application_Gelee Then
                Me.Formulaire_Geler_Application(True)
                blnGelePlanning_MAJ = True
            End If

            'Inisutur de l'avancement
            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2167", "Actualisation des données")
            _oBag.Progression.Start()

            ' Progression
            _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2168", "Modification des tâches"))

            'Raffraichir les données
            MDI_Raffraichir_Donnees("GROUPE_RESSOURCE")

            'Progression
            _oBag.Progression.Stop()

            'Degel eventuel du planning
            If blnGelePlanning_MAJ Then Me.Formulaire_Geler_Application(False)

        End If

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        frmGroupeRessource.Dispose()
        frmGroupeRessource = Nothing

    End Sub

    ''' <summary>
    ''' Called by: MenuItem_ListeUnites_Oeuvre_Click
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Lister_Unites_Oeuvre()

        'Gestion du Planning
        Dim blnGelePlanning_MAJ As Boolean

        'on affiche le formulaire
        Me.Cursor = Cursors.WaitCursor
        Dim frmUnite_Oeuvre As New frmListeUnites_Oeuvre(_oBag, _oPlanning)
        If Not Me.Planning_Consultation And Not Me.Planning_Restreint AndAlso _
      (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
      _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GroupeRessources)) _
  Then
            frmUnite_Oeuvre.Formulaire_Configurer(eModeSaisie.Transactionnel)    ' On est pas en mode consultation OK
        Else
            frmUnite_Oeuvre.Formulaire_Configurer(eModeSaisie.Consultation)    ' On est en mode consultation OK
        End If
        Me.Cursor = Cursors.Default

        ' Here the refresh is driven by an OK result rather than by Actualise_Planning.
        If frmUnite_Oeuvre.ShowDialog(Me) = DialogResult.OK Then
            If Me.Planning_Consultation = False Then

                'Tentative de gel du planning
                If Not _Application_Gelee Then
                    Me.Formulaire_Geler_Application(True)
                    blnGelePlanning_MAJ = True
                End If

                'Inisutur de l'avancement
                _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2167", "Actualisation des données")
                _oBag.Progression.Start()


                ' Progression
                _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2168", "Modification des tâches"))


                'Raffraichir les données
                MDI_Raffraichir_Donnees("UNITE_OEUVRE")

                'Progression
                _oBag.Progression.Stop()

                'Degel eventuel du planning
                If blnGelePlanning_MAJ Then Me.Formulaire_Geler_Application(False)
            End If
        End If
        ' The work unit table of dsActivite is rebuilt from dsUniteOeuvre whatever the dialog
        ' result.
        _oPlanning.dsActivite.UNITE_OEUVRE.Clear()
        _oPlanning.dsActivite.UNITE_OEUVRE.Merge(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.Copy())

        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        frmUnite_Oeuvre.Dispose()
        frmUnite_Oeuvre = Nothing

    End Sub

    ''' <summary>
    ''' Called by: (devenu inutile) panDonnees_OperationListe.initialiser
    ''' Called by: menuDonnees_EquipementListe.MenuItem_Nouveau
    ''' Called by: menuDonnees_EquipementListe.MenuItem_ModifierAfficher
    ''' </summary>
    ''' <param name="p_strRessource">machine au sens machine-outils (equipement de radiologie) ou au sens machine-physique (ordinateur)</param>
    ''' <remarks></remarks>
    Public Sub Action_Lister_Operations(Optional ByVal p_strRessource As String = "")

        Dim blnOk As Boolean = False
        Dim blnGelePlanning_MAJ As Boolean = False
        Dim strUniteOeuvreSelectionne As String

        'on affiche le formulaire
        Me.Cursor = Cursors.WaitCursor
        Dim frmActivite As New frmListeOperations(_oBag, _oPlanning)
        ' An empty or blank p_strRessource leaves the machine filter unset, so every operation is
        ' listed.
        If p_strRessource.Trim.Length > 0 Then
            frmActivite.Filtre_Machine = p_strRessource
        End If
        If Not Me.Planning_Consultation And Not Me.Planning_Restreint And _
            (_oPlanning.Utilisateur_Courant.Test_Niveau_Acces(eNiveauAccesUtilisateur.Expert) OrElse _
             _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.GroupeRessources)) _
        Then
            frmActivite.Formulaire_Configurer(eModeSaisie.Transactionnel)  ' On est pas en mode consultation OK
        Else
            frmActivite.Formulaire_Configurer(eModeSaisie.Consultation)  ' On est en mode Consultation OK
        End If
        Me.Cursor = Cursors.Default

        If frmActivite.ShowDialog(Me) = DialogResult.OK Then

        End If

        ' Outside consultation, a change reported by the form triggers the whole chain: menus,
        ' data refresh, rescheduling and task update, all under one freeze.
        If frmActivite.Actualise_Planning AndAlso Not Me.Planning_Consultation Then


            'Tentative de gel du planning
            If Not _Application_Gelee Then
                Me.Formulaire_Geler_Application(True)
                blnGelePlanning_MAJ = True
            End If

            'Inisutur de l'avancement
            _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2167", "Actualisation des données")
            _oBag.Progression.Start()

            ' Progression
            _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2168", "Modification des tâches"))

            '
            If _oPlanning.dsActivite.ACTIVITE.Rows.Count > 0 Then

                ' Des activités sont affectés aux tâches
                Configuration_Menu_Donnees()

                'Rechargement des valeurs des menus affichages et criteres rapides puis sauvegarde du choix courant (MAJ Evidence - Et enfin Changement des niveaux rapides)
                strUniteOeuvreSelectionne = rcbAffichage_Couleur.Selected_Value
                ' Reloading the combo resets its selection, so the current value is saved first
                ' and put back afterwards. The context combo below follows the same save, reload
                ' and restore pattern.
                Configuration_Menu_Charger_Couleurs()
                rcbAffichage_Couleur.Selected_Value = strUniteOeuvreSelectionne

                strUniteOeuvreSelectionne = rbcAccueil_Contexte.Selected_Value
                Configuration_Menu_Charger_Criteres_Rapides()
                rbcAccueil_Contexte.Selected_Value = strUniteOeuvreSelectionne

            Else

                ' Plus aucune activité affectée aux tache
                Dim nIndex As Integer

                ' Il faut supprimer l'option unite oeuvre du menu affichage et du menu zone de report
                For nIndex = rcbAffichage_Couleur.DropDownItems.Count - 1 To 0 Step -1
                    ' The loop runs backwards so that RemoveAt does not shift the indices of items
                    ' not yet visited. Every entry whose value is "OPERATION" is removed,
                    ' including duplicates.
                    If rcbAffichage_Couleur.DropDownItems(nIndex).Value = "OPERATION" Then
                        rcbAffichage_Couleur.DropDownItems.RemoveAt(nIndex)
                    End If
                Next

                For nIndex = rbcAccueil_Contexte.DropDownItems.Count - 1 To 0 Step -1
                    If rbcAccueil_Contexte.DropDownItems(nIndex).Value = "OPERATION" Then
                        rbcAccueil_Contexte.DropDownItems.RemoveAt(nIndex)
                    End If
                Next
            End If

            'Raffraichir les données
            MDI_Raffraichir_Donnees("ACTIVITE")


            'Actualise Les donées dependantes des unite oeuvre (valeurs nominales, nb postes, ....)
            Try
                ' The whole planning is rescheduled with alerts updated, no history, and locked
                ' tasks checked. On a claException the message is shown, planning aid and calage
                ' are deactivated, and the planning menu is rebuilt to match. Modified tasks are
                ' updated afterwards in both cases.
                _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Non, ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Oui)
            Catch ex As claException
                MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                Configuration_Menu_Planification()
            End Try

            'Marquage des tâche modifiees et reaffichage
            MDI_Mettre_A_Jour_Taches_Modifiees()

            'Progression
            _oBag.Progression.Stop()

            'Degel eventuel du planning
            If blnGelePlanning_MAJ Then Me.Formulaire_Geler_Application(False)
        End If

        Configuration_Menu_Donnees()
        Configuration_Menu_Charger_Criteres_Rapides()
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        frmActivite.Dispose()
        frmActivite = Nothing

    End Sub

    ''' <summary>
    ''' Called by: menuDonnees_Machine_CompatibleListe.MenuItem_Liste_Click
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Lister_Machines_Compatible()

        'Gestion du Planning
        Dim blnGelePlanning_MAJ As Boolean

        'on affiche le formulaire
        Dim frmMachineCompatibles As New frmMachinesCompatibles(_oBag, _oPlanning)

        'Initialisation attributs
        Me.Cursor = Cursors.WaitCursor
        ' The dialog opens only if configuration succeeds. The resynchronisation and full
        ' rescheduling below run in either case.
        If frmMachineCompatibles.Formulaire_Configurer("", True) Then
            Me.Cursor = Cursors.Default
            frmMachineCompatibles.ShowDialog(Me)
        End If

        'MAJ du DS ACTIVITE_RESSOURCE hors dataset tache
        _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Clear()
        ' Same resynchronisation of activity resources as after the resource list, done before
        ' rescheduling so that the planner works on the updated links.
        _oPlanning.dsActivite.ACTIVITE_RESSOURCE.Merge(_oPlanning.dsActiviteRessource.ACTIVITE_RESSOURCE.Copy())

        'Tentative de gel du planning
        If Not _Application_Gelee Then
            Me.Formulaire_Geler_Application(True)
            blnGelePlanning_MAJ = True
        End If

        'Inisutur de l'avancement
        _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2167", "Actualisation des données")
        ' The progress bar moves from 0 for rescheduling to 50 for the task update.
        _oBag.Progression.Start()

        ' Progression
        _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2169", "Lissage du planning"))

        'Actualisation du planning entier car on ne sait pas qu'elles sont les taches affectés par le changement
        Try
            _oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, ClaAppPlanning.ePlanif_MajAlertes.Oui, ClaAppPlanning.ePlanif_Historisation.Non, ClaAppPlanning.ePlanif_ActivationManuelle.Non, ClaAppPlanning.ePlanif_VerifVerrouillees.Oui)
        Catch ex As claException
            MessageBox.Show(ex.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
            Configuration_Menu_Planification()
        End Try


        ' Progression
        _oBag.Progression.ModifierProgression1(50, _oBag.Local.GetText(My.Resources.ID_RES, "_#2170", "Actualisation des tâches"))

        'Marquage des tâche modifiees et reaffichage
        MDI_Mettre_A_Jour_Taches_Modifiees()

        'Progression
        _oBag.Progression.Stop()

        'Degel eventuel du planning
        If blnGelePlanning_MAJ Then Me.Formulaire_Geler_Application(False)

        Configuration_Menu_Charger_Criteres_Rapides()
        Configuration_Menu_Rapide()
        Configuration_Menu_Fichier()
        ' Resets the cursor on the path where configuration failed and the dialog never restored
        ' it.
        Me.Cursor = Cursors.Default

        'FermerFenetreMachinesCompatibles
        frmMachineCompatibles.Formulaire_Fermer()
        ' Formulaire_Fermer is called before Dispose.
        frmMachineCompatibles.Dispose()
        frmMachineCompatibles = Nothing

    End Sub

End Class
