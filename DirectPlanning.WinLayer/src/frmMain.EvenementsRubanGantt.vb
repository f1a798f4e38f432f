' Partial part of the main window that reacts to ribbon buttons, Gantt selection events and events
' raised by the planning and background-processing objects. Most ribbon handlers just forward to
' Action_* methods. The rest keep the ribbon state, the status-bar texts and the notification
' history in step with the current selection and planning state. Calls that can come from other
' threads are marshalled onto the UI thread with Invoke before they touch controls. A separate
' routine fetches a remote XML version number and compares it with the running one.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports CalreVo.Kernel
Imports CalreVo.Ordo
Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer

Partial Public Class frmMain
    Inherits System.Windows.Forms.RibbonForm

#Region " Attributs "

    ' Objet qui enferme de nombreux objet à durée de vie importante

    'Indique si l'application est en cours de modification et empêche les traitements de l'évènement idle

    ' Index de la page active 

    ' Objet utilisé lors de changement d'état en mutlithread (actualisation autom)

    ' Gestion des notifications 

    ' Objet utilisé pour 
    ' - Afficher le hint sur les boutons de la status bar

    ' Délégué utilisé pour fermer le planning

#End Region  ' Attributs

#Region " Menu RIBBON "

#Region " Bouton Configuration "

    ''' <summary>
    ''' Opens the general-configuration dialog and, on OK only, applies the result in order: freeze
    ''' the application, refresh the title and menus, re-derive ribbon state from the Gantt
    ''' selection, refresh alerts and tasks under a progress bar, resize the Gantt, close the search
    ''' and list windows, then unfreeze.
    ''' </summary>
    Private Sub rbtConfiguration_Generale_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles rbtConfiguration_Generale.Click

        Dim _frmConfigGen As frmConfigGenerale
        Dim _blnGele As Boolean
        Dim _Nodes As VcNodeCollection
        Dim _oException As claException

        ' The dialog shares the same bag and planning objects, so edits made in it are already
        ' visible to this form when it closes.
        _frmConfigGen = New frmConfigGenerale(_oBag, _oPlanning)
        ' Records whether this call did the freezing, so that only a freeze it made is undone at
        ' the end and an outer freeze stays in place.
        _blnGele = False
        With _frmConfigGen
            .Formulaire_Configurer()
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If Not _Application_Gelee Then
                    Formulaire_Geler_Application(True)
                    _blnGele = True
                End If

                MDI_Mettre_A_Jour_Titre()
                Configuration_Menu()

                'Selon décision du CR du 31/05/2005 :
                'Si on change la durée de la période ou si on force l'actualisation
                'Alors on selectionne les boutons appropriés
                '-------------------------------------------
                If _frmGantt IsNot Nothing Then
                    _Nodes = _frmGantt.Gantt.NodeCollection
                    ' SelectNodes narrows the collection to the selected nodes, so Count below is
                    ' the selection size rather than the node total.
                    _Nodes.SelectNodes(VcSelectionType.vcSelected)

                    ' With 0 selected, the single-task and browse buttons are disabled; with 1,
                    ' single-task buttons are enabled; with 2 or more, multi-task buttons are
                    ' enabled instead.
                    If _Nodes.Count = 0 Then            ' Aucune sélectionnée
                        Menu_Ruban_Selection_Tache_Unique(False)
                        Configuration_Menu_Parcourir(False)
                    ElseIf _Nodes.Count = 1 Then        ' Une sélectionnée
                        Menu_Ruban_Selection_Tache_Unique(True)
                    Else                                ' Plusieurs sélectionnées
                        Menu_Ruban_Selection_Tache_Unique(False)
                        Menu_Ruban_Selection_Tache_Multiple(True)
                    End If
                End If

                ' #2137   Application des modifications 
                If .Force_Actualisation_Alerte Then
                    ' Alerts are recomputed before the progress bar starts, and again at the start
                    ' of the forced-refresh branch when that flag is also set.
                    _oPlanning.IndusTache_Actualise_Alertes()
                End If
                _oBag.Progression.Titre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2137", "Application des modifications")
                _oBag.Progression.Start()
                ' #2138   Modification des tâches.
                _oBag.Progression.ModifierProgression1(0, _oBag.Local.GetText(My.Resources.ID_RES, "_#2138", "Modification des tâches."))

                ' A forced refresh re-runs the planning automation and redraws everything.
                ' Otherwise, for any planning type other than Consultation, only the Gantt step
                ' size is resynced with the registry value, and only when it differs.
                If .Force_Actualisation Then
                    _oPlanning.IndusTache_Actualise_Alertes()

                    ' Only a claException is caught here. The user sees the message, then planning
                    ' help and snapping are turned off and the planning menu is rebuilt so its
                    ' buttons match that state.
                    Try
                        _oPlanning.IndusTache_AutomatePlanification()
                    Catch _oException
                        MessageBox.Show(_oException.Message, _oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        _oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                        Configuration_Menu_Planification()
                    End Try
                    '#2139	Actualisation des tâches.
                    _oBag.Progression.ModifierProgression1(25, _oBag.Local.GetText(My.Resources.ID_RES, "_#2139", "Actualisation des tâches."))
                    ' Redraws the display with the progress bar moved to 25 percent.
                    MDI_Raffraichir_Affichage(True)
                ElseIf _oPlanning.Type_Planning <> eTypePlanning.Consultation AndAlso _frmGantt IsNot Nothing Then
                    ' On vérifie la taille de l'unité
                    If _frmGantt.getGantt.TimeUnitsPerStep <> _
                    _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General,
                    eSousChapitreSysRegistre_General.TacheGantt, eCleSysRegistre_Taches.TempsAffichageTaillePas) Then
                        ' La taille a changé
                        _frmGantt.getGantt.TimeUnitsPerStep =
                        CShort(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General,
                        eSousChapitreSysRegistre_General.TacheGantt, eCleSysRegistre_Taches.TempsAffichageTaillePas))
                    End If
                End If
                ' Mise à jour du gantt
                If _frmGantt IsNot Nothing Then
                    MDI_Mettre_A_Jour_Titre()
                    _frmGantt.Formulaire_Active_Redimensionnement()
                End If

                'Au changement de la config ferme la recherche et les listes paramétrables
                f_Recherche_Tache_Fermer()
                ' Closing these windows keeps them from showing results built with the previous
                ' configuration.
                f_Liste_Tache_Fermer()
                'Rétabli le blocage du concepteur de l'appli si verrouillé
                If _blnGele Then Formulaire_Geler_Application(False)
                ' Stop pairs with the Start above and only runs on the OK path, where Start was
                ' called.
                _oBag.Progression.Stop()
            End If
            ' Disposed whatever the dialog result, because a modal form is not disposed
            ' automatically when it closes.
            .Dispose()
        End With
        _frmConfigGen = Nothing

    End Sub

    Private Sub rbtConfiguration_Listes_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles rbtConfiguration_Listes.Click
        Action_Configurer_ListesParametrables()
    End Sub

#End Region  ' Bouton Configuration

#Region " Bouton Quick Access "

    Private Sub rbtQuick_Recent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Recent.Click
        Action_Ouvrir_Recents()
    End Sub

    Private Sub rbtQuick_Importer_Click(
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Importer.Click
        Action_Importer_Nouveau_Elements(True)
    End Sub

    Private Sub rbtQuick_Rafraichir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Rafraichir.Click
        Planning_Actualiser()
    End Sub

    Private Sub rbtQuick_Signaler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Signaler.Click
        Action_Signaler_Modification()
    End Sub

    Private Sub rbtQuick_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Annuler.Click
        Action_Defaire()
    End Sub

    Private Sub rbtQuick_Retablir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Retablir.Click
        Action_Refaire()
    End Sub

    Private Sub rbtQuick_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Apercu.Click
        Action_Imprimer(True)
    End Sub

    Private Sub rbtQuick_Impression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Impression.Click
        Action_Imprimer(False)
    End Sub

    Private Sub rbtQuick_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Ouvrir.Click
        Action_Ouvrir_Planning()
    End Sub

    Private Sub rbtQuick_Sauver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtQuick_Sauver.Click
        Action_Sauvegarder()
    End Sub

#End Region  ' Bouton Quick Access

#Region " Bouton Donnees "

    ''' <summary>
    ''' The button's Value holds an integer code, trimmed before CInt; a non-numeric Value makes
    ''' CInt throw.
    ''' </summary>
    Private Sub rbtDonnee_Entite_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    )
        Dim _rbtSender As RibbonButton

        _rbtSender = CType(sender, RibbonButton)
        Action_Lister_Entites(CInt(_rbtSender.Value.Trim))

    End Sub

    ''' <summary>
    ''' Same pattern as the entity buttons: the trimmed Value is the integer code of the
    ''' technical-element list to show.
    ''' </summary>
    Private Sub rbtDonnees_Technique_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    )
        Dim _rbtSender As RibbonButton

        _rbtSender = CType(sender, RibbonButton)
        Action_Lister_Elements_Techniques(CInt(_rbtSender.Value.Trim))

    End Sub

#End Region  ' Bouton Donnees

#Region " Bouton Marqueur "

    ''' <summary>
    ''' Value is the marker code applied to the selected Gantt nodes; it is converted without
    ''' trimming.
    ''' </summary>
    Private Sub rbtMarqueur_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    )
        Dim _rbtSender As RibbonButton

        _rbtSender = CType(sender, RibbonButton)
        _frmGantt.Action_Nodes_Modifier_Marqueur(CInt(_rbtSender.Value))

    End Sub

#End Region  ' Bouton Marqueur

#Region " Bouton Liste Parametrables "

    Private Sub rbtListeParam_Click(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    )
        Dim _rbtSender As RibbonButton

        _rbtSender = CType(sender, RibbonButton)
        ' Two keywords open the list configuration or the multi-criteria search; any other Value
        ' is read as a list number.
        Select Case _rbtSender.Value

            Case "config"
                ' Configurer les listes parametrables 
                Action_Configurer_ListesParametrables()

            Case "recherche"
                ' Recherche multicriteres
                Action_Rechercher_Taches(Nothing, "")

            ' Val returns the leading number of the string, so "3" gives 3 and "-2" gives -2, and
            ' a Value with no leading number gives 0.
            Case Else ' positive et negative sont traitées par cette fonciton
                ' Liste parametrable x                
                Action_Lister_Taches(CInt(Val(_rbtSender.Value)))
        End Select

    End Sub

#End Region  ' Bouton Liste Parametrables

#Region " Bouton Aide "

    Private Sub ribMain_DisplayHelp(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs
    ) Handles ribMain.DisplayHelp
        Action_Affiche_Documentation()
    End Sub

#End Region  ' Bouton Aide

#Region " Localisation du Ribbon "

    ''' <summary>
    ''' Called for each ribbon element to localise either its caption or its tooltip, depending on
    ''' e.blnToolTip.
    ''' </summary>
    Private Sub ribMain_Localise(
    ByVal sender As Object,
    ByVal e As System.Windows.Forms.RibbonLocalizeEvenArgs
    ) Handles ribMain.Localise
        Dim _item As IRibbonElement

        _item = DirectCast(sender, IRibbonElement)
        '---------------------------
        If e.blnToolTip = False Then  ' localisation standard (texte du bouton)
            ' A code of "_#0000" or an empty code means the element has no localisation entry, so
            ' its current text is left untouched.
            If _item.Code_Localisation <> "_#0000" AndAlso _
            _item.Code_Localisation <> String.Empty Then
                ' GetText returns the resource text for the code, or the element's default text
                ' when none exists; the same flag tells Set_Localisation which text to replace.
                _item.Set_Localisation(CStr(_oBag.Local.GetText( _
                My.Resources.ID_RES, _item.Code_Localisation, _item.Default_Localisation).Clone), e.blnToolTip)
            End If
        Else  ' Localisation ToolTip
            If _item.Code_Localisation_ToolTip <> "_#0000" AndAlso _
            _item.Code_Localisation_ToolTip <> String.Empty Then
                _item.Set_Localisation(CStr(_oBag.Local.GetText( _
                My.Resources.ID_RES, _item.Code_Localisation_ToolTip, _item.Default_Localisation_ToolTip).Clone), e.blnToolTip)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Extends the Gantt selection according to the chosen combo value; nothing happens when no
    ''' Gantt or no Evidence object exists.
    ''' </summary>
    Private Sub f_Selectionne_Choix(ByVal p_Valeur As Integer)

        If Not IsNothing(_frmGantt) Then
            If Me.Evidence IsNot Nothing Then ' Selon la valeur de la combo
                Me.Evidence.Selection_Etendue(p_Valeur)
                _frmGantt.Action_EtendreSelection()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Switches the browsing context: it stores the index, tells Evidence, rebuilds the home and
    ''' browse menus, saves the choice as a user preference and updates the search window's layout.
    ''' </summary>
    Private Sub f_Positionne_Contexte(ByVal p_Valeur As Integer)
        Dim lintDebutTache As Integer

        If IsNothing(_frmGantt) Then Exit Sub

        lintDebutTache = -1

        ' The index is stored even when Evidence is Nothing, so later code sees the requested
        ' context.
        _IndexContexte = p_Valeur

        If Me.Evidence IsNot Nothing Then ' Selon la valeur de la combo
            Me.Evidence.ContexteChange(p_Valeur)
        End If
        ' Remise à jour des menus concernés
        Configuration_Menu_Accueil()
        Configuration_Menu_Parcourir(True)

        ' Sauvegarder le contexte sélectionné pour la prochaine ouverture du planning
        If Planning_Ouvert Then
            ' Saved only while a planning is open, so the next opening of that planning restores
            ' this context.
            _oPlanning.Utilisateur_Courant.SetPreference( _
            eChapitreSysRegistreUtilisateur.Preference, eSousChapitreSysRegistreUtilisateur.Parcourir, _
            eCleSysRegistreUtilisateur_Preferences.ContexteSelectionne, p_Valeur)
        End If

        f_Recherche_Tache_Agencer_MAJ_Evidence(p_Valeur)
     
    End Sub

    ' Actualise la vue pour retirer les mises en évidence d'un planning
    Private Sub Action_Actualise_Mise_En_Evidence()
        If Me.Evidence IsNot Nothing Then
            Me.Evidence.Actualise_Evidence()
            Configuration_Menu_Parcourir(True)
        End If
    End Sub

    ''' <summary>
    ''' Menu contextuel des navigations pour gérer le grisage des boutons
    ''' </summary>
    Public Sub MenusRibbonsDeplacerVers_Configurer(ByRef p_menuConfigurer As Object, Optional ByVal p_PlusieursNoeuds As Boolean = True, Optional ByVal p_Id_Tache As Integer = 0)
        ' Passes the menu by reference straight to the Gantt form, which enables or disables the
        ' "move to" entries for one node or several; without a Gantt form the menu is left as it
        ' was.
        If Not IsNothing(_frmGantt) Then
            _frmGantt.MenusRibbonsDeplacerVers_Configurer(p_menuConfigurer, p_PlusieursNoeuds, p_Id_Tache)
        End If
    End Sub

#End Region  ' Localisation du Ribbon


#End Region  ' Menu RIBBON

#Region " Evènement du GANTT "

    Private Sub _frmGantt_Click(sender As Object, e As System.EventArgs) Handles _frmGantt.Click

    End Sub

    ''' <summary>
    ''' ByRef on sender matches the signature of the Gantt form's event.
    ''' </summary>
    Private Sub _frmGantt_ClickGantt(ByRef sender As Object, ByVal e As System.EventArgs) Handles _frmGantt.ClickGantt
        ' On cache le bouton pour les petits écrans
        ribMain.HideOrbDropDown()
    End Sub

    ''' <summary>
    ''' Each selection handler follows the same order: tell Evidence the selection kind, set the
    ''' ribbon buttons, set the status text, then give focus back to the Gantt control so keyboard
    ''' navigation keeps working.
    ''' </summary>
    Private Sub _frmGantt_Selection_Aucune_Tache(
    ByVal e As System.EventArgs
    ) Handles _frmGantt.Selection_Aucune_Tache
        '--------------------------------------------

        If Me.Evidence IsNot Nothing Then
            Me.Evidence.SelectionChange(ClaAppPlanning.eSelectionTache.Aucune)
        End If

        Menu_Ruban_Selection_Tache_Unique(False)
        Configuration_Menu_Parcourir()
        tss_Message.Text = String.Empty
        _frmGantt.Gantt.Focus()

    End Sub

    Private Sub _frmGantt_Selection_Tache_Multiples(
    ByVal e As System.EventArgs
    ) Handles _frmGantt.Selection_Tache_Multiples
        '----------------------------------------------

        If Me.Evidence IsNot Nothing Then
            Me.Evidence.SelectionChange(ClaAppPlanning.eSelectionTache.Multiple)
        End If

        Menu_Ruban_Selection_Tache_Unique(False)
        Menu_Ruban_Selection_Tache_Multiple(True)

        ' #2174   "%1 taches sélectionnées"
        tss_Message.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2174", "%1 tâches sélectionnées", _frmGantt.GetListeTacheSelectionnee.Count)

        _frmGantt.Gantt.Focus()

    End Sub

    Private Sub _frmGantt_Selection_Tache_Unique(
    ByVal e As System.EventArgs
    ) Handles _frmGantt.Selection_Tache_Unique
        '----------------------------------------------
        _oPlanning.Selectionner_Tache(_frmGantt.getCurrent_Tache)

        If Me.Evidence IsNot Nothing Then
            Me.Evidence.SelectionChange(ClaAppPlanning.eSelectionTache.Unique)
        End If

        Menu_Ruban_Selection_Tache_Unique(True)

        ' #2175   Une tache selectionnée
        tss_Message.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2175", "Une tâche sélectionnée")
        _frmGantt.Gantt.Focus()

    End Sub

#End Region

    Private Sub evt_Afficher_Fenetre_Apropos(ByRef sender As Object, ByRef e As System.EventArgs) Handles _oPlanning.Evt_Afficher_Fenetre_Apropos
        Action_Affiche_Apropos()
    End Sub
    ''' <summary>
    ''' The user's choice goes back through e.intModeAffichage, where the planning object reads it
    ''' after raising the event.
    ''' </summary>
    Private Sub _oPlanning_Evt_Afficher_Selection_ModeAffichage(ByRef sender As Object, ByRef e As DirectPlanning.AppLayer.EventModeAffichage) Handles _oPlanning.Evt_Afficher_Selection_ModeAffichage
        e.intModeAffichage = Action_Affiche_Selection_Affichage()
    End Sub
    ' Cette méthode est interceptée par le plannng pour éviter les close start et end multiples
    Private Sub evt_VLS_Fermer_Planning() Handles _oPlanning.Evt_Fermer_Planning
        ' The event can be raised off the UI thread; Invoke runs the close on the form's thread
        ' and waits for it to finish.
        If Me.InvokeRequired Then
            _dVLSFermerPlanning = New dAffiche(AddressOf Planning_Fermer_VLS)
            Me.Invoke(_dVLSFermerPlanning)
        Else
            Planning_Fermer_VLS()
        End If
    End Sub

    Private Sub _oPlanning_Fin_AidePlannification(ByRef sender As Object, ByRef e As System.EventArgs) Handles _oPlanning.Fin_AidePlannification
        Action_Actualise_Mise_En_Evidence()
    End Sub
    ''' <summary>
    ''' Shows a message on behalf of the planning object and writes the dialog result into e.eResult
    ''' for the caller. Errors use the dedicated error form; other icons use a standard message box.
    ''' </summary>
    Private Sub _oPlanning_Message(ByRef sender As Object, ByRef e As DirectPlanning.AppLayer.EventMessage) Handles _oPlanning.Message
        If e.eIcon = MessageBoxIcon.Error Then
            Dim _frmErreur As frmErreur
            _frmErreur = New frmErreur(_oBag)
            _frmErreur.SupportEmail = "support@editeur.example"
            _frmErreur.AppName = "DirectPlanning 2"
            _frmErreur.SupportEmail = "support@editeur.example"

            ' With no exception and a blank description, the error form gets the plain message,
            ' title, icon and buttons; otherwise it gets the exception and description.
            If e.oException Is Nothing AndAlso e.strDescription.Trim.Length = 0 Then
                _frmErreur.Formulaire_Configurer(e.strMessage, e.strTitre, e.eIcon, e.eBouton)
            Else
                _frmErreur.Formulaire_Configurer(e.oException, e.strDescription)
            End If
            e.eResult = _frmErreur.ShowDialog(Me)
        Else
            e.eResult = MessageBox.Show(Me, e.strMessage, e.strTitre, e.eBouton, e.eIcon)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the remote version number is greater than the local one, and sets
    ''' p_Version to the remote version. The sleeps below block the calling thread, for 10 seconds
    ''' up front and then in 5-second steps.
    ''' </summary>
    Private Function Recherche_Mise_A_Jour(ByVal p_blnAfficheTT As Boolean, ByRef p_Version As Version) As Boolean
        ' p_blnAfficheTT True : Le ToolTip est afficher dés qu'il y a une mise à jour dispo
        ' p_blnAfficheTT False : Alors on ne fait que vérifier qu'il y a une mise à jour et rapidement car on ne veux pas risquer 
        '                        que le formulaire svautoclick soit afficher
        Dim _UrlClient As New WebClient()
        Dim m_streamData As Byte()
        Dim m_streamReader As StringReader
        Dim m_Xmlreader As XmlTextReader
        '
        Dim _Patch As String
        Dim _xmlDocument As XmlDocument
        Dim _xmlNode As XmlNode
        Try
            If p_blnAfficheTT Then
                ' On affiche le toolTip 10 secondes apres la première de DirectPlanning quelque soit la forme active
                Threading.Thread.Sleep(10000)
            End If

            _UrlClient.BaseAddress = "http://www.editeur.example"
            m_streamData = _UrlClient.DownLoadData(("version/directplanning_version.xml"))
            m_streamReader = New StringReader(System.Text.Encoding.UTF8.GetString(m_streamData))
            m_Xmlreader = New XmlTextReader(m_streamReader)
            ' Clearing the resolver stops the reader from fetching external entities or DTDs
            ' referenced by the downloaded document.
            m_Xmlreader.XmlResolver = Nothing
            '
            _xmlDocument = New XmlDocument
            _xmlDocument.Load(m_Xmlreader)
            _Patch = String.Empty
            ' Only the document's top-level children are examined; if several are named "version",
            ' the last one wins.
            For Each _xmlNode In _xmlDocument.ChildNodes
                If _xmlNode.Name = "version" Then
                    _Patch = _xmlNode.InnerText
                End If
            Next _xmlNode
            '
            Dim _VersionLocale As Version
            ' The local version is built from the assembly's major and minor numbers, the Revision
            ' resource value and the assembly build number, in that argument order.
            _VersionLocale = New Version(My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Resources.Revision, My.Application.Info.Version.Build)
            ' If no version node was found, _Patch is empty, so this constructor throws and the
            ' Catch makes the function return False.
            p_Version = New Version(_Patch)

            If p_Version.CompareTo(_VersionLocale) > 0 Then
                If p_blnAfficheTT Then
                    ' Waits until this form is visible and active and no planning is open or the
                    ' planning status is Aucun, so the tooltip does not interrupt work in
                    ' progress.
                    Do While Me.Visible = False OrElse Not Me Is Form.ActiveForm OrElse _
                    (Not _oPlanning Is Nothing AndAlso Not _oPlanning.Statut = eStatutPlanning.Aucun)
                        Threading.Thread.Sleep(5000)
                    Loop
                    Threading.Thread.Sleep(1000)

                    ' #2176 Il existe une nouvelle version de DirectPlanning. Utiliser le menu d'aide / Mise à jour
                    Affiche_ToolTip("_#2176", "", "")
                End If
                ' True is returned whether or not the tooltip was shown.
                Return True
            End If
        Catch ex As Exception
            ' Connexion internet non disponible
        End Try
        ' Reached when the versions are equal or older, and after any failure (download, XML
        ' parse, version parse), because the Catch swallows every exception.
        Return False
    End Function
 
    Private Sub _claTraitement_AfficheFormulaire(ByVal sender As Object, ByVal e As System.EventArgs) Handles _claTraitement.AfficheFormulaire
        Affiche_Notification()
    End Sub

    ''' <summary>
    ''' Marshals the automatic refresh request onto the UI thread, passing the flag that says
    ''' whether a refresh is wanted.
    ''' </summary>
    Private Sub _claTraitement_ActualiserPlanning(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventBoolean)
        If Me.InvokeRequired Then
            Dim _dActualise As dActualise
            _dActualise = New dActualise(AddressOf f_Actualisation_Automatique)
            Me.Invoke(_dActualise, e.bBool)
        Else
            f_Actualisation_Automatique(e.bBool)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes right away only when the form is idle, not minimised, auto-refresh is enabled in
    ''' preferences and no other window is open. Otherwise, when a refresh was requested, it marks
    ''' the status as Special and posts a notification for later.
    ''' </summary>
    Private Sub f_Actualisation_Automatique(ByVal p_Bool As Boolean)
        Dim _blnMajWebAutoMaj As Boolean
        Dim _Version As Version

        If _blnIdle AndAlso Not Me.WindowState = FormWindowState.Minimized AndAlso
            CBool(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preference, _
            eSousChapitreSysRegistreUtilisateur.Principal, eCleSysRegistreUtilisateur_Preferences.Actualisation_Auto)) AndAlso
            Not Fenetre_Ouverte Then

            ' And binds tighter than Or here: the refresh goes ahead for a consultation planning
            ' that is not restricted, or for a restricted one with no pending changes.
            If Planning_Consultation And Not (Planning_Restreint) Or _
            Planning_Consultation And (Planning_Restreint) And Not _oPlanning.HasChanges Then

                ' Si l'utilisateur peut réaliser une actualisation automatique
                If p_Bool Then
                    Planning_Actualiser(True)
                End If

                ' #1163   Affiche le composant de navigation qui est lié à la date courante
                ' Uniquement si l'utilisateur a demandé l'option
                If CBool(_oPlanning.Utilisateur_Courant.GetPreference(eChapitreSysRegistreUtilisateur.Preference, eSousChapitreSysRegistreUtilisateur.Principal, eCleSysRegistreUtilisateur_Preferences.Date_Courante_Affichee)) Then
                    ' Moves the Gantt view to today and redraws the current-date line, but only
                    ' when the user turned that preference on.
                    Action_Aller(eNavigationXgantt.DateCourante)
                    _frmGantt.Actualise_Ligne_Date_Courante()
                End If
                ' Leaving here skips the deferred-notification step, since the refresh has already
                ' been handled.
                Exit Sub
            End If
        End If

        ' On indique la MAJ mais plus tard
        If p_Bool Then
            SetStatut(System.Windows.Forms.eTabEtat.Special)
            f_Ajoute_Notification(Now, "_#1151", "", "")
            f_Affiche_Notification()
        End If
    End Sub

    Private Sub _claTraitement_ChangeStatut(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventStatut) Handles _claTraitement.ChangeStatut
        SetStatut(e.eStatut)
    End Sub

    Private Sub _claTraitement_Notification(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventNotification) Handles _claTraitement.Notification
        Ajoute_Notification(e.dteNotification, e.strNotification, e.strNotification1, e.strNotification2)
    End Sub

    Private Sub _claTraitement_AfficheToolTip(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventNotification) Handles _claTraitement.AfficheToolTip
        Affiche_ToolTip(e.strNotification, e.strNotification1, e.strNotification2)
    End Sub

    Private Sub _claTraitement_AfficheMessage(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventNotification) Handles _claTraitement.AfficheMessage
        Affiche_Message(e.strNotification, e.strNotification1, e.strNotification2)
    End Sub

    Private Sub _claTraitement_AfficheMessageErreur(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventNotification) Handles _claTraitement.AfficheMessageErreur
        Affiche_MessageErreur(e.strNotification, e.strNotification1, e.strNotification2)
    End Sub

    Private Sub _claTraitement_MiseEnEvidence(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventMiseEnEvidence) Handles _claTraitement.MiseEnEvidence
        Affiche_MiseEnEvidence(e._intCodeControle)
    End Sub

    Private Sub _claTraitement_StatutPlanning(ByVal sender As Object, ByVal e As DirectPlanning.WinLayer.EventNotification) Handles _claTraitement.StatutPlanning
        Affiche_StatutPlanning(e.strNotification, e.strNotification1, e.strNotification2)
    End Sub

    ''' <summary>
    ''' Shows the latest message in the status box and puts it at the top of the history with an
    ''' HH:mm prefix, for example "14:05 : message", so the newest entry is always first.
    ''' </summary>
    Private Sub f_Ajoute_Notification(ByVal p_Date As Date, ByVal p_Notification As String,
    ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        rtxt_Statut_Notification.TextBoxText = f_getMessageTraitement(p_Notification, p_strComp1, p_strComp2)
        _strNotifications = p_Date.ToString("HH:mm") & " : " & _
        f_getMessageTraitement(p_Notification, p_strComp1, p_strComp2) & Environment.NewLine & _strNotifications
    End Sub

    ' #1671 affiche la configuration d'un planning
    Private Sub f_Statut_Planning(ByVal p_Statut As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        rtxt_Statut_Planning.TextBoxText = f_getMessageTraitement(p_Statut, p_strComp1, p_strComp2)
    End Sub

    ' #2177   Affiche un message d'erreur
    Private Sub f_Affiche_MessageErreur(ByVal p_strMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        Dim _strMessage As String
        ' A blank message shows nothing. Otherwise %1 becomes a line break and %2 the formatted
        ' detail.
        If p_strMessage.Trim.Length > 0 Then
            _strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#2177", _
            "Une erreur a été rencontrée pendant l'exécution d'une tâche.%1" & _
            "Merci de contacter votre administrateur.%1" & _
            "Détail : %2", Environment.NewLine, f_getMessageTraitement(p_strMessage, p_strComp1, p_strComp2))
            MessageBox.Show(Me, _strMessage, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ' #1150   Affiche l'information sur la barre de statut
    Private Sub f_Affiche_ToolTip(ByVal p_strMessage As String, ByVal p_strComp1 As String, ByVal p_strComp2 As String)
        _ToolTipMessage.IsBalloon = True
        _ToolTipMessage.ShowAlways = True
        ' Balloon shown at the status bar's left and top position for 4000 milliseconds.
        _ToolTipMessage.Show(f_getMessageTraitement(p_strMessage, p_strComp1, p_strComp2), Me, bar_Status.Left, bar_Status.Top, 4000)
    End Sub
    ''' <summary>
    ''' Shows the notification history in a topmost window in the bottom-right corner of the working
    ''' area, without taking focus from the window the user is in.
    ''' </summary>
    Private Sub f_Affiche_Notification()
        ' The window is recreated when it was never built or has been closed and disposed.
        If _frmProcessus Is Nothing OrElse _frmProcessus.IsDisposed Then
            _frmProcessus = New frmProcessus()
        End If
        Dim _handleSave As IntPtr
        ' The active window handle is saved before showing and restored afterwards, so the
        ' notification does not move focus.
        _handleSave = GetActiveWindow() 'récupére le titulaire de la fenêtre active pour que le soit en premier plan
        _frmProcessus.Contenu = _strNotifications
        Dim _Largeur As Integer
        Dim _Hauteur As Integer
        '#2178
        _frmProcessus.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2178", "Notifications DirectPlanning")
        _Largeur = SystemInformation.VirtualScreen.Width
        _Hauteur = SystemInformation.VirtualScreen.Height
        _frmProcessus.Top = My.Computer.Screen.WorkingArea.Height - _frmProcessus.Height
        _frmProcessus.Left = My.Computer.Screen.WorkingArea.Width - _frmProcessus.Width
        ' When already visible, the window keeps its place and only its content and title change.
        If Not _frmProcessus.Visible Then
            frmProcessus.ShowInactiveTopmost(_frmProcessus)
        End If
        SetActiveWindow(_handleSave)
    End Sub

#Region "MaJ Statut Planning"

    Private Sub f_SetStatut(ByVal p_Etat As System.Windows.Forms.eTabEtat)
        ' The status only ever rises: a lower value never overwrites a higher one already shown.
        If rtb_Statut.Etat < p_Etat Then rtb_Statut.Etat = p_Etat
    End Sub

#End Region
End Class
