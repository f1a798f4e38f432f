' Sets the localized captions of the Gantt form's pop-up menus and configures the task pop-up for
' profiles with restricted access. Formulaire_Localiser looks up each caption through GetText with
' a resource id, a key and a French fallback text, and appends an ellipsis to some captions.
' MenusPopup_Tache_Configurer picks one of three configuration routines from the planning's input
' mode and its restricted-access flag. The restricted routine first hides all ten marker entries
' and disables the editing commands. When exactly one node is marked and a current task exists, it
' shows again each configured marker and ticks it from the task's marker state.
Option Strict Off
Option Explicit On
Imports WinTreeGantt
Imports VB = Microsoft.VisualBasic


Imports VBDiagramme
Imports NetronRessource = NETRONIC.XGantt.NETRONICRessource


Imports FWDCPO = VSDataCtl.ClsFromPointerOwner
Imports UniCode = VSDataCtl.ClsFindUnicode
Imports DiagChpc = VBDiagramme.ClasseChipsChange


Imports CalreVo.DirectPlanning.Kernel

Partial Class frmGanttIndus
    Inherits frmGantt


#Region "Localisation"

    ''' <summary>
    ''' Every caption comes from the localization lookup, so a missing translation falls back to the
    ''' French text given as the third argument. The result is cloned before it is assigned.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        pop_Tache_Couper.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0564", "Couper").Clone
        pop_Tache_Copier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1048", "Copier").Clone
        pop_Tache_Coller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1168", "Coller").Clone
        ' The ellipsis is added after the lookup, so translations do not have to contain it and it
        ' is the same in every language.
        pop_Tache_Detail.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1619", "Détail de la tâche").Clone & "…"
        pop_Tache_Marqueurs.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1542", "Marqueurs").Clone
        pop_Tache_Etendre_Selection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2585", "Etendre la sélection").Clone

        ' Factory plannings use a fixed caption. Other planning types read the resource title from
        ' the system registry and pass it as an extra argument that fills the '%1' placeholder of
        ' the text.
        If _oPlanning.Type_Planning = eTypePlanning.PLANNING_USINES Then
            pop_Tache_Deplacer_Vers_Machine_Compatible.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1628", "Déplacer vers machine compatible").Clone
        Else
            pop_Tache_Deplacer_Vers_Machine_Compatible.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1629", "Déplacer vers '%1'", _
                                CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.GENERAL, eSousChapitreSysRegistre_General.RESSOURCE, eCleSysRegistre_Ressource.TITRE))).Clone
        End If

        pop_Tache_Lier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2944", "Lier ces tâches entre-elles").Clone

        pop_Tache_Reporter.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1630", "Reporter").Clone
        pop_Tache_Reporter_24h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1631", "dans 24h00").Clone
        pop_Tache_Reporter_48h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1632", "dans 48h00").Clone
        pop_Tache_Reporter_1_Semaine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1633", "dans une semaine").Clone
        pop_Tache_Reporter_2_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1634", "dans deux semaines").Clone
        pop_Tache_Reporter_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1635", "à une date").Clone & " …"
        pop_Tache_Reporter_Plusieurs_Heures.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1636", "dans plusieurs heures").Clone & " …"
        pop_Tache_Reporter_Plusieurs_Jours.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1637", "dans plusieurs jours").Clone & " …"
        pop_Tache_Reporter_Plusieurs_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1638", "dans plusieurs semaines").Clone & " …"

        pop_Tache_Dupliquer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1640", "Dupliquer").Clone

        ' The duplicate submenu reuses the same keys (_#1631 to _#1638) as the postpone submenu,
        ' so both submenus show identical delay labels. Only the "à cet endroit" entry has a key
        ' of its own.
        pop_Tache_Dupliquer_24h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1631", "dans 24h00").Clone
        pop_Tache_Dupliquer_Immediat.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1639", "à cet endroit").Clone
        pop_Tache_Dupliquer_48h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1632", "dans 48h00").Clone
        pop_Tache_Dupliquer_1_Semaine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1633", "dans une semaine").Clone
        pop_Tache_Dupliquer_2_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1634", "dans deux semaines").Clone
        pop_Tache_Dupliquer_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1635", "à une date").Clone & " …"
        pop_Tache_Dupliquer_Plusieurs_Heures.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1636", "dans plusieurs heures").Clone & " …"
        pop_Tache_Dupliquer_Plusieurs_Jours.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1637", "dans plusieurs jours").Clone & " …"
        pop_Tache_Dupliquer_Plusieurs_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1638", "dans plusieurs semaines").Clone & " …"

        ' Plan, finish and lock each follow the same pattern: a parent "_Liste" item and two child
        ' items with their own keys.
        pop_Tache_Planifier_Liste.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1620", "Planifier").Clone
        pop_Tache_Planifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2558", "Planifier les tâches").Clone
        pop_Tache_Non_Planifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2559", "Déplanifier les tâches").Clone

        pop_Tache_Terminer_Liste.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1058", "Terminer").Clone
        pop_Tache_Terminer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2560", "Terminer les tâches").Clone
        pop_Tache_Non_Terminer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2578", "Tâches non commencées").Clone

        pop_Tache_Verrouiller_Liste.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1625", "Verrouiller").Clone
        pop_Tache_Verrouiller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2579", "Verrouiller les tâches").Clone
        pop_Tache_Non_Verrouiller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2580", "Déverrouiller les tâches").Clone

        pop_Tache_Supprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1169", "Supprimer").Clone
        pop_Tache_Diviser.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1641", "Subdiviser la tâche").Clone & " …"
        pop_Tache_Autres_Actions.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2226", "Autres actions").Clone & " …"

        pop_Tache_Caler_Gamme_A_Gauche.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2582", "Caler cette gamme au plus tôt (à gauche)").Clone()
        pop_Tache_Caler_Gamme_A_Droite.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2583", "Caler cette gamme au plus tard (à droite)").Clone()

        pop_Lien_Modifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1126", "Modifier ce lien").Clone & "…"
        pop_Lien_Supprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0652", "Supprimer ce lien").Clone

        pop_Diagramme_Coller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1168", "Coller").Clone

        pop_Diagramme_Naviguer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2227", "Naviguer").Clone
        pop_Diagramme_NaviguerVueGlobale.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2228", "Naviguer avec la vue globale").Clone

        pop_Diagramme_Creer_Tache.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2577", "Créer une tâche").Clone & "…"
        pop_Diagramme_Rechercher.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2765", "Rechercher les tâches").Clone & "…"

        pop_Diagramme_ModeSelection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2710", "Mode sélection").Clone
        pop_Diagramme_ModeCreationTache.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2709", "Mode création de tâche").Clone
        pop_Diagramme_ModeCreationLien.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2708", "Mode création de lien").Clone

        pop_Projection_Rechercher.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2765", "Rechercher les tâches").Clone & "…"

        pop_Echelle_Editer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2766", "Définir les dates d'aide à la planification").Clone
        pop_Echelle_DebutOrdo.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2767", "Placer ici la date de début d'aide à la planification").Clone
        pop_Echelle_FinOrdo.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2768", "Placer ici la date de fin d'aide à la planification").Clone
        ' The five timescale entries use consecutive keys _#2229 to _#2233.
        pop_Echelle_1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2229", "Echelle des temps 1").Clone
        pop_Echelle_2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2230", "Echelle des temps 2").Clone
        pop_Echelle_3.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2231", "Echelle des temps 3").Clone
        pop_Echelle_4.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2232", "Echelle des temps 4").Clone
        pop_Echelle_5.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2233", "Echelle des temps 5").Clone

        pop_Echelle_Aller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2567", "Aller à une date donnée …").Clone
        pop_Echelle_AllerDateJour.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2566", "Aller à la date du jour").Clone
        pop_Echelle_AllerDebutPlanif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2769", "Aller à la date de début d'aide à la planification").Clone
        pop_Echelle_AllerFinPlanif.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2770", "Aller à la date de fin d'aide à la planification").Clone

        popCalendrierEchelle.Text = _oLocal.GetText(My.Resources.ID_RES, "_#3150", "Vue du calendrier définissant l'échelle de temps").Clone

        ' The chart's date lines are localized last, after every menu caption has been set.
        f_Localiser_Date_Lines_Xgantt()
    End Sub


#End Region

#Region "Menus"

    ' CONFIGURATION DES MENUS AU POPUP ET PAR GROUPE DE PROFIL
    ' IMPORTANT : lorsque l'on représente le popup, il suffit de ne mettre en actif (enabled) que l'unique item
    Private Sub MenusPopup_Tache_Configurer()

        ' The admin menus are used only when the planning is not in CONSULTATION mode and access
        ' is not restricted. Restriction wins over the input mode: a restricted profile in input
        ' mode fails the first test and gets the restricted menu. An unrestricted profile in
        ' CONSULTATION mode falls through to the consultation menu.
        If _oPlanning.ModeSaisie <> eModeSaisie.CONSULTATION And Not _oPlanning.Acces_Restreint Then
            ' Administrateur ou mode saisie
            MenusPop_Tache_Configurer_Admin()
        ElseIf _oPlanning.Acces_Restreint Then
            ' Profil à accès restreint : juste changer le statut des tâches
            MenusPop_Tache_Configurer_Restreint()
        Else
            ' Mode Consultation pour les autres profils
            MenusPop_Tache_Configurer_Consultation()
        End If


    End Sub


    ''' <summary>
    ''' Builds the task pop-up for restricted profiles. Clipboard, linking and structural commands
    ''' are turned off, and markers are offered only for a single marked task.
    ''' </summary>
    Private Sub MenusPop_Tache_Configurer_Restreint()
        Dim I As Integer

        ' These flags record whether any marker is shown at all, any with number 1–5, and any with
        ' number 6–10. They drive the marker submenu and its vertical separator once the loop
        ' ends.
        Dim bAauMoinsMrqEnable As Boolean = False
        Dim bAauMoinsMrq1a5Enable As Boolean = False
        Dim bAauMoinsMrq6a10Enable As Boolean = False


        Dim sCodePere As String = ""
        Dim sTxtPere As String = ""


        ' Active les différents niveaux de codes du marqueur
        Dim drcfgmrq As dsConfigMarqueur0.CONFIG_MARQUEURRow
        ' Désactivation de tous les items
        For I = 0 To 9
            ' Slots 0–9 hold markers 1–10. Hiding all of them first means markers shown for a
            ' previous pop-up do not remain visible when they no longer qualify.
            _tab_pop_Tache_Marqueur(I).Visible = False
        Next I
        pop_Tache_Autres_Actions.Visible = False

        ' Possibilité de terminer plusieurs tâches
        Call Me.f_DisableMenuItem(pop_Tache_Terminer_Liste, False)

        'Desactivation des fonctions basiques pour le mode restreint en attentant d'avoir des certitudes
        pop_Tache_Copier.Enabled = False
        ' Cut, copy, paste and link are disabled outright, not through f_DisableMenuItem.
        pop_Tache_Couper.Enabled = False
        pop_Tache_Coller.Enabled = False
        Call Me.f_DisableMenuItem(pop_Tache_Etendre_Selection, False)
        Call Me.f_DisableMenuItem(pop_Tache_Deplacer_Vers_Machine_Compatible, True)
        pop_Tache_Lier.Enabled = False

        ' Postpone, duplicate, plan, lock, delete and split go through f_DisableMenuItem with
        ' True. Move-to-machine gets True too, while selection extension and termination get
        ' False.
        Call Me.f_DisableMenuItem(pop_Tache_Reporter, True)
        Call Me.f_DisableMenuItem(pop_Tache_Dupliquer, True)
        Call Me.f_DisableMenuItem(pop_Tache_Planifier_Liste, True)
        Call Me.f_DisableMenuItem(pop_Tache_Verrouiller_Liste, True)
        Call Me.f_DisableMenuItem(pop_Tache_Supprimer, True)
        Call Me.f_DisableMenuItem(pop_Tache_Diviser, True)
        pop_Tache_Autres_Actions.Visible = False

        ' Markers are set up only for exactly one marked node with a current task. With no
        ' selection or several nodes, the Else branch hides the detail, marker and
        ' selection-extension items.
        If Not _NodeColMarked Is Nothing AndAlso _NodeColMarked.Count = 1 AndAlso Not _TacheCurr Is Nothing Then
            ' POP-UP TACHE ACTIVE : pop_Tache_Marqueurs

            For Each drcfgmrq_bcl As dsConfigMarqueur0.CONFIG_MARQUEURRow In _
            Me._oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.Select("", "NUM_MARQUEUR", DataViewRowState.CurrentRows)

                ' The empty filter with sort "NUM_MARQUEUR" and CurrentRows returns the configured
                ' markers in ascending marker-number order.
                drcfgmrq = drcfgmrq_bcl
                ' A marker qualifies when its row is not deleted, its label is not blank after
                ' trimming, and the active display's AFFICHE_MARQUEUR flag for that number is set.
                If Not drcfgmrq.RowState = DataRowState.Deleted _
                AndAlso drcfgmrq.LABEL_MARQUEUR.Trim <> String.Empty _
                AndAlso _oFormStatus.AffichageActif.Enregistrement.AFFICHE_MARQUEUR(drcfgmrq.NUM_MARQUEUR) Then
                    ' le marqueur courant n'est pas supprimé et est spécifié
                    I = drcfgmrq.NUM_MARQUEUR - 1

                    ' The slot is the marker number minus one, for example marker 7 uses slot 6.
                    ' Marker numbers must therefore lie between 1 and 10 to index the ten slots.
                    _tab_pop_Tache_Marqueur(I).Visible = True
                    bAauMoinsMrqEnable = True

                    ' Example: if markers 3 and 8 qualify, marker 3 sets the 1–5 flag and marker 8
                    ' sets the 6–10 flag, so the vertical separator is shown later.
                    If drcfgmrq.NUM_MARQUEUR <= 5 Then
                        bAauMoinsMrq1a5Enable = True
                    End If
                    If drcfgmrq.NUM_MARQUEUR > 5 Then
                        bAauMoinsMrq6a10Enable = True
                    End If

                    ' Type 1 markers show the bare label. Any other type gets a trailing ellipsis.
                    If drcfgmrq.TYPE_MARQUEUR = 1 Then
                        _tab_pop_Tache_Marqueur(I).Text = drcfgmrq.LABEL_MARQUEUR
                    Else
                        ' drcfgmrq.TYPE_MARQUEUR = 2
                        _tab_pop_Tache_Marqueur(I).Text = drcfgmrq.LABEL_MARQUEUR & "…"
                    End If
                    ' The check mark shows whether this marker is active for the current task,
                    ' looked up by task id and marker number.
                    _tab_pop_Tache_Marqueur(I).Checked = _oPlanning.dsTacheMarqueur.TACHE_MARQUEUR.IsActif(_TacheCurr.ID_TACHE, CInt(drcfgmrq.NUM_MARQUEUR))

                    _tab_pop_Tache_Marqueur(I).Enabled = True

                End If

            Next

            pop_Tache_Detail.Visible = True

            ' The marker submenu appears only if at least one marker qualified, but its separator
            ' is shown in every case.
            pop_Tache_Marqueurs.Visible = bAauMoinsMrqEnable
            pop_Tache_sep_Marqueurs.Visible = True


            ' The vertical separator between the two marker groups appears only when both the 1–5
            ' and the 6–10 groups have a visible entry.
            pop_Tache_Marqueurs_sep_vertical.Visible = bAauMoinsMrq6a10Enable And bAauMoinsMrq1a5Enable


            ' For a single task, selection extension stays available while split and the two
            ' range-alignment commands are hidden.
            pop_Tache_Etendre_Selection.Visible = True
            pop_Tache_Diviser.Visible = False
            pop_Tache_Caler_Gamme_A_Droite.Visible = False
            pop_Tache_Caler_Gamme_A_Gauche.Visible = False


            ' Possibilité de terminer plusieurs tâches
            Call Me.f_DisableMenuItem(pop_Tache_Terminer_Liste, False)

        Else
            ' Without a single marked task, the detail, marker and selection-extension items are
            ' all hidden, along with their separator.
            pop_Tache_Detail.Visible = False
            pop_Tache_Marqueurs.Visible = False
            pop_Tache_sep_Marqueurs.Visible = False
            pop_Tache_Etendre_Selection.Visible = False
            pop_Tache_Diviser.Visible = False
            pop_Tache_Autres_Actions.Visible = False
        End If


    End Sub

#End Region

End Class
