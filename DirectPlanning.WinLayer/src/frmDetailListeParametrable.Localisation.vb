' Gives the parametrable list detail form its user-visible texts and fills its fixed combo-box
' choices. Each caption, tooltip and item comes from a GetText lookup on the My.Resources.ID_RES
' resource set by a "_#nnnn" key, with a French default text as the third argument. Some captions
' depend on the planning type: for a linear planning they name machines, otherwise they insert a
' resource label read from the planning's system registry. Some lookups go through _oBag.Local and
' others through _oLocal, with the same resource id and key scheme.
Imports System.Windows.Forms
Imports CalreVo.Kernel
Imports DirectPlanning.Kernel
Imports DirectPlanning.WinLayer.Components

Partial Public Class frmDetailListeParametrable
    Inherits frmDetailRoot

#Region "Interface"

    ''' <summary>
    ''' Runs the base form's localisation first, then overwrites this form's own menus, toolbar
    ''' buttons, tabs, criteria, options, context menu and sort and print controls. Every assignment
    ''' sets a Text, ToolTipText or LabelText property, except for one length limit, so the form's
    ''' state apart from its captions stays as it was.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()

        ' The base class runs before the lines below, so any caption it sets on a shared control
        ' is replaced by the value assigned here.
        MyBase.Formulaire_Localiser()

        ' Several keys are shared between the menu bar and the toolbar (_#0286, _#0691, _#1081),
        ' so changing one resource text renames the menu item and the matching toolbar tooltip
        ' together.
        mnut_Fichier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1586", "Fichier")
        mnut_Liste.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1587", "Liste")
        mnu_Apercu.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0286", "Aperçu avant impression…")
        mnu_ConfigImpression.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1588", "Configurer l'impression…")
        mnu_Enregistrer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1081", "Enregistrer")
        mnu_Imprimer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0691", "Imprimer")
        mnu_ListeAfficher.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1589", "Afficher")
        mnu_Quitter.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1590", "Quitter")

        ' This button gets the same key for its caption and its tooltip, so both always show the
        ' same text.
        btn_ts_Actions_Calculer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1591", "Afficher la liste")
        btn_ts_Actions_Calculer.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1591", "Afficher la liste")
        btn_ts_Actions_Imprimer.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0691", "Imprimer")
        btn_ts_Actions_Enregistrer.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1081", "Enregistrer")
        btn_ts_Actions_Apercu.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#0286", "Aperçu avant impression…")

        btn_MettreEnEvidence.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1592", "Mettre en évidence")
        btn_Filtrer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1593", "Filtrer")
        btn_Centrer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1594", "Centrer sur")
        btn_Fermer.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0684", "Fermer")
        btn_Modifier.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1401", "Modifier")

        ' txt_Nom_liste is a custom component whose caption is set through LabelText instead of
        ' Text.
        txt_Nom_liste.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1595", "Nom de la liste")

        ong_Criteres.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1596", "Critères")
        ong_CriteresAvances.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1597", "Critères avancés")
        ong_Options.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0661", "Options")
        ong_Resultat.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1598", "Résultat")

        ' The two spaces before the title and the " :" after it are added outside GetText, so
        ' translated resource entries must not include them.
        grp_Rest_Avant.Text = "  " + _oLocal.GetText(My.Resources.ID_RES, "_#1599", "Ne pas rechercher avant") + " :"
        grp_Rest_Apres.Text = "  " + _oLocal.GetText(My.Resources.ID_RES, "_#1600", "Ne pas rechercher après") + " :"
        ' The trailing space in the defaults "Avant le " and "Après le " is part of the text
        ' handed to GetText.
        rad_Rest_Avant_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1601", "Avant le ")
        rad_Rest_Apres_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1602", "Après le ")

        ' A linear planning always gets the fixed wording about machines. Every other planning
        ' type takes the second branch, which builds the text from a registry value.
        If _oPlanning.Type_Planning = eTypePlanning.PlanningLineaire Then
            grp_Ressource.Text = "  " + _oBag.Local.GetText(My.Resources.ID_RES, "_#1603", "Ne rechercher que sur les machines") + " :"
        Else
            ' The fourth GetText argument fills the %1 placeholder. It is the level-1 resource
            ' label from the organisation chapter of the planning's system registry, passed
            ' through CStr. For example, a label of "Ateliers" would give "  Ne rechercher que sur
            ' les Ateliers :".
            grp_Ressource.Text = "  " + _oBag.Local.GetText(My.Resources.ID_RES, "_#1604", "Ne rechercher que sur les %1", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eOrganisation, eSousChapitreSysRegistre_General.eNiveau1, eCleSysRegistre_Ressource.eRessource_Libelle))) + " :"
        End If

        lin_Options.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0661", "Options")
        lin_Voir_uniquement.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1605", "Voir uniquement")
        ' These are the texts for the option check boxes. The alert sub-filters (risk of delay,
        ' delay, too early, marker, manual, cycle or system error) each have their own key,
        ' separate from the general alert check box.
        chk_Inclure_NonPlanifie.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1606", "Inclure les tâches non planifiées")
        chk_Inclure_Termine.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1607", "Inclure les tâches terminées")
        chk_Uniq_Verrouille.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1608", "Les tâches verrouillées")
        chk_Uniq_Alerte.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1609", "Les tâches en alerte")
        chk_Uniq_Alerte_RisqueRetard.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1610", "Les tâches avec risque de retard")
        chk_Uniq_Alerte_Retard.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1611", "Les tâches en retard")
        chk_Uniq_Alerte_TropTot.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1612", "Les tâches débutant trop tôt")
        chk_Uniq_Alerte_Marqueur.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1613", "Les tâches avec retard de réception d'un élément")
        chk_Uniq_Alerte_Manuelle.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1614", "Les tâches en alerte manuelle")
        chk_Uniq_Alerte_CycleSysteme.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1615", "Les tâches impliquées dans un cycle ou une erreur système")
        ' The "(*)" in this caption and in the next one refers to the note set on lbl_asterix. The
        ' note says that these two criteria are volatile and are not saved.
        chk_Uniq_Import.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1616", "Les tâches du dernier import (*)")
        chk_Uniq_AControler.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1617", "Les tâches à contrôler (suite à traitement sur une ressource) (*)")
        lbl_asterix.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1618", "(*) Ces critères de recherche sont volatiles et non sauvegardés.")

        ' pour respecter le MCD et pour d'autres raisons il est nécessaire de limiter
        ' le nom de la liste à 100 caractères
        txt_Nom_liste.MaxLength = 100

        ' The ellipsis is appended after the lookup, so the resource text itself carries no "…".
        ' Items that open a further dialog get it this way.
        pop_Tache_Detail.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1619", "Détail de la tâche") & "…"
        pop_Tache_Marqueurs.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1542", "Marqueurs")
        pop_Tache_Planifier_Liste.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1620", "Planifier")
        pop_Tache_Planifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1621", "Planifier la tâche")
        pop_Tache_Non_Planifier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1622", "Déplanifier la tâche")
        pop_Tache_Terminer_Liste.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1058", "Terminer")
        pop_Tache_Terminer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1623", "Terminer la tâche")
        pop_Tache_Non_Terminer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1624", "Tâche non commencée")
        pop_Tache_Verrouiller_Liste.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1625", "Verrouiller")
        pop_Tache_Verrouiller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1626", "Verrouiller la tâche")
        pop_Tache_Non_Verrouiller.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1627", "Déverrouiller la tâche")
        ' The caption for moving a task follows the same planning-type rule as grp_Ressource
        ' above. Here the registry label is quoted through the %1 placeholder, for example
        ' "Déplacer vers 'Ateliers'".
        If _oPlanning.Type_Planning = eTypePlanning.PlanningLineaire Then
            pop_Tache_Deplacer_Vers_Machine_Compatible.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1628", "Déplacer vers machine compatible")
        Else
            pop_Tache_Deplacer_Vers_Machine_Compatible.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1629", "Déplacer vers '%1'", CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eOrganisation, eSousChapitreSysRegistre_General.eNiveau1, eCleSysRegistre_Ressource.eRessource_Libelle)))
        End If
        ' The Reporter and Dupliquer submenus use the same keys (_#1631 to _#1638) for their delay
        ' entries, so one resource edit renames the matching entry in both menus.
        pop_Tache_Reporter.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1630", "Reporter")
        pop_Tache_Reporter_24h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1631", "dans 24h00")
        pop_Tache_Reporter_48h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1632", "dans 48h00")
        pop_Tache_Reporter_1_Semaine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1633", "dans une semaine")
        pop_Tache_Reporter_2_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1634", "dans deux semaines")
        pop_Tache_Reporter_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1635", "à une date") & "…"
        pop_Tache_Reporter_Plusieurs_Heures.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1636", "dans plusieurs heures") & "…"
        pop_Tache_Reporter_Plusieurs_Jours.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1637", "dans plusieurs jours") & "…"
        pop_Tache_Reporter_Plusieurs_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1638", "dans plusieurs semaines") & "…"
        pop_Tache_Dupliquer_Endroit.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1639", "à cet endroit")
        pop_Tache_Dupliquer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1640", "Dupliquer")
        pop_Tache_Dupliquer_24h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1631", "dans 24h00")
        pop_Tache_Dupliquer_48h00.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1632", "dans 48h00")
        pop_Tache_Dupliquer_1_Semaine.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1633", "dans une semaine")
        pop_Tache_Dupliquer_2_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1634", "dans deux semaines")
        pop_Tache_Dupliquer_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1635", "à une date") & "…"
        ' From here, the "Plusieurs" entries of the Dupliquer menu append " …" with a leading
        ' space, while their Reporter counterparts append "…" without one.
        pop_Tache_Dupliquer_Plusieurs_Heures.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1636", "dans plusieurs heures") & " …"
        pop_Tache_Dupliquer_Plusieurs_Jours.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1637", "dans plusieurs jours") & " …"
        pop_Tache_Dupliquer_Plusieurs_Semaines.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1638", "dans plusieurs semaines") & " …"
        pop_Tache_Supprimer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1169", "Supprimer")
        pop_Tache_Diviser.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1641", "Subdiviser la tâche") & " …"

        ' The sort controls cover one "Trier par" key and two "Puis par" keys. The index suffixes
        ' 0, 1 and 2 pair each ascending and descending radio button with one sort level.
        box_Tri.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2879", "Ordre de tri")
        box_Impression.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2880", "Options d'impression")
        rad_SortAsc0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2881", "Croissant")
        rad_SortAsc1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2881", "Croissant")
        rad_SortAsc2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2881", "Croissant")
        rad_SortDesc0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2882", "Décroissant")
        rad_SortDesc1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2882", "Décroissant")
        rad_SortDesc2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2882", "Décroissant")
        lbl_Trier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2883", "Trier par")
        lbl_Puis_0.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2884", "Puis par")
        lbl_Puis_1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2884", "Puis par")
        ' These are the print options: a page break, a grand total and a subtotal.
        chk_PageBreak.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2885", "Saut de page pour")
        chk_ReportSumPrinted.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2886", "Imprimer le total général")
        chk_BreakSumPrinted.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2887", "Imprimer un sous-total")

    End Sub

#End Region

#Region "Initialisation de la forme"

    ''' <summary>
    ''' Adds the three period units to each restriction combo box in the order days, weeks, months,
    ''' so their item indices are 0, 1 and 2. Reordering these calls changes which unit each index
    ''' denotes. Items.Add appends without clearing, so a second call would list every choice twice.
    ''' </summary>
    Private Sub Formulaire_Charger_Valeurs_Fixes()

        ' Restriction : cbo_Rest_Avant_Periode
        cbo_Rest_Avant_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1642", "Jours avant le jour courant"))
        cbo_Rest_Avant_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1643", "Semaines avant la semaine courante"))
        cbo_Rest_Avant_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1644", "Mois avant le mois courant"))

        ' Restriction : cbo_Rest_Apres_Periode
        cbo_Rest_Apres_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1645", "Jours après le jour courant"))
        cbo_Rest_Apres_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1646", "Semaines après la semaine courante"))
        cbo_Rest_Apres_Periode.Items.Add(_oLocal.GetText(My.Resources.ID_RES, "_#1647", "Mois après le mois courant"))

    End Sub

#End Region

End Class
