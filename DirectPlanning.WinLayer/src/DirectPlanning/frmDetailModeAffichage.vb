' Localizes the captions of the display-mode detail form and prepares it for creating, duplicating
' or editing a display mode. Formulaire_Configurer_Identifiant drives the sequence: base setup,
' localization, then Formulaire_Agencer (fixed values, combo data, field lists, enabled state).
' After that it creates the claAppModeAffichage helper, loads or copies a display mode, and
' rearranges the sort, line, marker, alert and restriction sections. The enabled state of inputs
' follows _ModeSaisie: modification disables them and the creation modes enable them. The
' _FormulaireCharge and _MarqueursActivables flags are raised only after the whole sequence has
' run.
Imports DirectPlanning.WinLayer
#Region " Imports "
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
#End Region

Namespace Global.DirectPlanning
    Namespace WinLayer
        Partial Public Class frmDetailModeAffichage
            Inherits frmDetailRoot

#Region " Méthodes Formulaires Propre "
#Region " Formulaire_Localiser : Traduit les libellé d'écran "
            ''' <summary>
            ''' Each GetText call takes the resource id, a key, a French fallback text and, for some
            ''' keys, a value substituted for %1. Several keys are reused for identical captions,
            ''' such as "_#1693" for both sort labels and "_#1689" for the scale tab, group and
            ''' label.
            ''' </summary>
            Protected Overrides Sub Formulaire_Localiser()
                MyBase.Formulaire_Localiser()

                ' The window title is set before anything else because it is copied into the two
                ' period fields further down, so moving this line would change those labels.
                Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1684", "Configuration des modes d'affichage")

                ong_Affichage_1.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1685", "Affichage du Planning")
                ong_Affichage_2.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1686", "Affichage des Tâches")
                ong_Affichage_3.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1687", "Affichage des Marqueurs")
                ong_Affichage_Rest.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1688", "Restrictions d'affichage")
                ong_Affichage_Echelle.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1689", "Echelle de temps")

                grp_Projection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1690", "Projection")

                ' The " :" suffix is appended outside the translated text, so translations never
                ' carry the colon themselves.
                txt_Lib.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1691", "Nom du mode d'affichage") & " :"
                lbl_Zone_Groupement.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1692", "Groupement") & " :"
                lbl_Zone_Groupement_Tri.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1693", "Tri") & " :"
                lbl_Zone_Groupement_Tri_Asc.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1694", "Sens") & " :"
                lbl_Zone_Groupement_Affichage.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1589", "Afficher") & " :"
                lbl_Zone_Projection.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1695", "Une ligne par") & " :"
                lbl_Zone_Projection_Tri.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1693", "Tri") & " :"
                lbl_Zone_Projection_Tri_Asc.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1694", "Sens") & " :"
                lbl_Zone_Projection_Affichage.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1589", "Afficher") & " :"

                grp_EchelleTemps.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1689", "Echelle de temps")
                lbl_Echelle_Temps.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1689", "Echelle de temps")
                chk_Affiche_Grille.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1696", "Voir les graduations secondaires (Grises)")
                chk_Echelle_Temps_Condensee.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1697", "Condenser l'échelle de temps")

                chk_Rest_Avant.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1698", "Ne pas afficher les tâches situées :")
                rad_Rest_Avant_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1601", "Avant le ")
                chk_Rest_Apres.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1698", "Ne pas afficher les tâches situées :")
                rad_Rest_Apres_Date.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1602", "Après le ")


                grp_Tache.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1699", "Lignes des Tâches")
                lbl_Nb_Ligne_par_Tache.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1700", "Nombre de lignes par tâche") & " :"
                lbl_Zone_Couleur_Tache.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1701", "Couleur principale par") & " :"

                lbl_Couleur_Degrade.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1702", "de manière")
                rad_Couleur_Uni.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1703", "unie")
                rad_Couleur_Degrade.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1704", "en dégradé")

                lbl_Taille_Texte.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1705", "Taille du texte") & " :"

                chk_Affiche_Alerte.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1706", "Voir le message d'alerte sur la ligne")
                chk_Affiche_Jauge.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1707", "Voir la jauge d'état d'avancement")
                chk_Affiche_Verrou.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1708", "Voir le verrou")
                chk_Affiche_liens_directs.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1709", "Voir les liens directs uniquement")
                chk_Affiche_Couleur_Transition.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#1710", "Couleur des temps de transition selon l'élément technique dominant")
                chk_Active_A_Planifier.LabelText = _oLocal.GetText(My.Resources.ID_RES, "_#3276", "Ne pas afficher les tâches « A planifier » ")

                For i As Integer = 0 To 4 Step 1
                    ' The five task lines are held in arrays indexed 0 to 4, while the displayed
                    ' number is i + 1; for example, index 0 reads "Données affichées sur la ligne
                    ' 1 :". Both label arrays need at least five entries or this loop throws.
                    _tab_lbl_Layer(i).Text = _oLocal.GetText(My.Resources.ID_RES, "_#1711", "Données affichées sur la ligne %1", CStr(i + 1)) & " :"
                    _tab_lbl_Couleur_Layer(i).Text = _oLocal.GetText(My.Resources.ID_RES, "_#1712", "Couleur de la ligne %1 par", CStr(i + 1)) & " :"
                Next

                grp_MarqueursH.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1250", "Marqueurs Horizontaux")
                grp_MarqueursV.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1251", "Marqueurs Verticaux")

                For i As Integer = 1 To 5 Step 1
                    ' This loop counts from 1 to 5 and subtracts one for the index, giving the
                    ' same mapping as above: i = 1 writes Ligne(0) as "Tâche ligne 1".
                    Ctl_SchemaTache.Ligne(i - 1) = _oLocal.GetText(My.Resources.ID_RES, "_#1713", "Tâche ligne %1", CStr(i))
                Next

                ' The display-mode name is limited to 50 characters.
                txt_Lib.MaxLength = 50

                chk_Rest_Ressource.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1714", "N'afficher que les tâches situées sur :")
                ' From here on, texts come from _oBag.Local instead of _oLocal, with the same call
                ' signature.
                lbl_Resultat.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1715", "A l'écran, vous verrez (*) :")
                lbl_Zoom_Commentaire.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1716", "(*) Approximation pour un écran en résolution 1680 x 1050")
                ' The footnote joins two separate resource strings with a literal "%" between
                ' them, so each key is translated on its own.
                lbl_Zoom_Commentaire.Text &= "%" & _oBag.Local.GetText(My.Resources.ID_RES, "_#1717", "/Les « jours » indiqués sont des jours de 24 heures, vous pourrez voir un horizon bien plus grand si vous utilisez une échelle de temps condensée masquant les zones d'inactivité (nuits, week-end, etc).")
                btn_Echelle_Defaut.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1718", "Rétablir les valeurs par défaut")

                lbl_Etiquette_Zoom_G_1.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3277", "Zoom fort")
                lbl_Etiquette_Zoom_D_1.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#3278", "Zoom faible")

                lbl_Niveau_Zoom_1.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1719", "Niveau de zoom initial :")
                ' Labels 2 to 5 pass 1 to 4, so each ratio label refers to the previous scale. For
                ' example, lbl_Niveau_Zoom_3 reads "Rapport de zoom avec l'échelle 2 :", while
                ' lbl_Niveau_Zoom_1 holds the initial level.
                lbl_Niveau_Zoom_2.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1720", "Rapport de zoom avec l'échelle %1 :", CStr(1))
                lbl_Niveau_Zoom_3.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1720", "Rapport de zoom avec l'échelle %1 :", CStr(2))
                lbl_Niveau_Zoom_4.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1720", "Rapport de zoom avec l'échelle %1 :", CStr(3))
                lbl_Niveau_Zoom_5.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1720", "Rapport de zoom avec l'échelle %1 :", CStr(4))
                ' The scale names carry the same number as their control suffix, 1 to 5.
                lbl_Nom_Zoom_1.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1721", "Echelle %1", CStr(1))
                lbl_Nom_Zoom_2.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1721", "Echelle %1", CStr(2))
                lbl_Nom_Zoom_3.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1721", "Echelle %1", CStr(3))
                lbl_Nom_Zoom_4.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1721", "Echelle %1", CStr(4))
                lbl_Nom_Zoom_5.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1721", "Echelle %1", CStr(5))

                lin_Echelle_Temps.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1722", "Réglage des niveaux de zoom des échelles de temps")

                lbl_Couleur_Inactivite.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1723", "Couleur des zones d'inactivité :")
                rdo_Couleur_Uni_Inactivite.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1724", "hachurée")
                rdo_Couleur_Degrade_Inactivite.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1704", "en dégradé")
                lin_Zone_Couleur_Inactivite.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1725", "Zones d'inactivité")
                ' Me.Text still holds the localized title from the start of this method. In add
                ' mode Formulaire_Configurer_Identifiant later replaces the title, but these two
                ' labels keep the earlier text.
                txt_Rest_Apres_Periode.LabelText = Me.Text
                txt_Rest_Avant_Periode.LabelText = Me.Text

                ' The tree's choice group caption is emptied and its global option hidden in every
                ' case. The resource and group captions are renamed only for resource-type
                ' plannings; otherwise the control keeps its own captions.
                tvw_Ressource.grp_Choix.Text = ""
                tvw_Ressource.opt_Global.Visible = False
                If _oPlanning.Type_Planning = eTypePlanning.eTypePlanningRessource Then
                    tvw_Ressource.Libelle_Option_Ressource = _oBag.Local.GetText(My.Resources.ID_RES, "_#1541", "Machines")
                    tvw_Ressource.Libelle_Option_Groupe_Ressource = _oBag.Local.GetText(My.Resources.ID_RES, "_#1726", "Sections")
                End If

            End Sub
#End Region

#Region " Formulaire_Configurer_Identifiant : Ajoute des commandes à la classe parent "
            ''' <summary>
            ''' Prepares the form for a given mode and display-mode id, then returns True.
            ''' </summary>
            Public Overrides Function Formulaire_Configurer_Identifiant(ByVal p_Mode As eModeSaisie, ByVal p_IdAffichage As Integer) As Boolean
                ' Base configuration runs first, then localization, then layout, then the data
                ' load below.
                MyBase.Formulaire_Configurer_Identifiant(p_Mode, p_IdAffichage)
                Formulaire_Localiser()
                Formulaire_Agencer()

                ' The display-mode helper is built from the shared bag and planning after layout
                ' and before any data is loaded or copied.
                _AppModeAffichage = New claAppModeAffichage(_oBag, _oPlanning)

                ' A new display mode starts as a copy of the standard mode, then has its
                ' name cleared so the user must enter one.
                If p_Mode = eModeSaisie.eModeAjout Then
                    Formulaire_Saisie_Dupliquer(eTypeDefaultModeAffichage.eAffichageDefaut)
                    txt_Lib.BoxText = String.Empty
                    ' The inner call localizes the noun and the outer one substitutes it for %1,
                    ' giving for example "Création : Mode d'affichage ".
                    Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0160", "Création : %1 ", _
                                                     _oBag.Local.GetText(My.Resources.ID_RES, "_#1727", "Mode d'affichage"))
                ElseIf p_Mode = eModeSaisie.eModeDuplication Then
                    ' Duplication copies the mode identified by p_IdAffichage and, unlike add
                    ' mode, keeps its name.
                    Formulaire_Saisie_Dupliquer(p_IdAffichage)
                Else
                    ' Every other mode lands here, including modification and
                    ' eModeAjoutEtDupliquer, and loads the existing record by p_IdAffichage.
                    Formulaire_Saisie_Charger(p_IdAffichage)
                End If
                ' These arrangement steps run in every branch, after the load or copy has
                ' happened.
                Combos_Tri_Agencer()
                Lignes_Agencer()
                Marqueurs_Agencer()
                Formulaire_Agencer_Alerte()
                Formulaire_Agencer_Restriction()

                ' Both flags are set only once loading and arranging are complete.
                _FormulaireCharge = True
                _MarqueursActivables = True

                ' CanFocus is false when the name field is hidden or disabled, in which case the
                ' active control is left unchanged.
                If txt_Lib.CanFocus Then
                    Me.ActiveControl = txt_Lib
                End If

                ' The result is always True, whichever branch ran above.
                Return True
            End Function
#End Region

#Region " Formulaire_Agencer : Ajoute des commandes à la classe parent "
            ''' <summary>
            ''' Order of steps: fixed values and combo contents are filled first, then the field
            ''' lists for the task lines, and only then is the enabled state applied.
            ''' </summary>
            Protected Overrides Sub Formulaire_Agencer()
                Formulaire_Charger_Valeurs_Fixes()
                Combos_Charger_Donnees()
                Lignes_Charger_Liste_Champs()
                Formulaire_Agencer_Controles()
                ' Masquer le bouton Suivant / Cette option ne nous intéresse pas pour la création d'un Mode d'Affichage par défaut
                btn_Suivant.Visible = False
            End Sub
#End Region

#Region " Formulaire_Agencer_Controles : Modifi comportement du formulaire (Actif / Inactif, Afficher / Masqué...) "
            ''' <summary>
            ''' Maps the entry mode to a single enabled flag. Modification disables the inputs; add,
            ''' duplication and add-and-duplicate enable them. Any other value of _ModeSaisie leaves
            ''' the controls in their current state.
            ''' </summary>
            Private Sub Formulaire_Agencer_Controles()
                Select Case _ModeSaisie
                    Case eModeSaisie.eModeModification
                        Formulaire_Agencer_Controles(False)

                    Case eModeSaisie.eModeAjout, eModeSaisie.eModeDuplication
                        Formulaire_Agencer_Controles(True)

                    ' Add-and-duplicate is treated exactly like add and duplication.
                    Case eModeSaisie.eModeAjoutEtDupliquer
                        Formulaire_Agencer_Controles(True)

                End Select
            End Sub

            ''' <summary>
            ''' Applies one flag to the combo boxes, check boxes, radio buttons, text inputs and
            ''' both task panels.
            ''' </summary>
            Private Sub Formulaire_Agencer_Controles(ByVal p_blnActif As Boolean)
                Formulaire_Agencer_Controles_Combobox(p_blnActif)
                Formulaire_Agencer_Controles_Checkbox(p_blnActif)
                Formulaire_Agencer_Controles_RadioBouton(p_blnActif)
                Formulaire_Agencer_Controles_Text(p_blnActif)

                pan_Tache_Haut.Enabled = p_blnActif
                pan_Tache_Bas.Enabled = p_blnActif
            End Sub

            ''' <summary>
            ''' Covers the five line-colour combos plus the grouping, projection, scale, restriction
            ''' period and text-size combos.
            ''' </summary>
            Private Sub Formulaire_Agencer_Controles_Combobox(ByVal p_blnActif As Boolean)
                cbo_Couleur_Layer_1.Enabled = p_blnActif
                cbo_Couleur_Layer_2.Enabled = p_blnActif
                cbo_Couleur_Layer_3.Enabled = p_blnActif
                cbo_Couleur_Layer_4.Enabled = p_blnActif
                cbo_Couleur_Layer_5.Enabled = p_blnActif
                cbo_Donnee_Groupement.Enabled = p_blnActif
                cbo_Donnee_Projection.Enabled = p_blnActif
                cbo_Echelle_Temps.Enabled = p_blnActif
                cbo_Rest_Apres_Periode.Enabled = p_blnActif
                cbo_Rest_Avant_Periode.Enabled = p_blnActif
                cbo_Taille_Texte.Enabled = p_blnActif
                cbo_Zone_Groupement_Affichage.Enabled = p_blnActif
                cbo_Zone_Groupement_Asc.Enabled = p_blnActif
                cbo_Zone_Groupement_Tri.Enabled = p_blnActif
                cbo_Zone_Projection_Affichage.Enabled = p_blnActif
                cbo_Zone_Projection_Asc.Enabled = p_blnActif
                cbo_Zone_Projection_Tri.Enabled = p_blnActif


            End Sub

            Private Sub Formulaire_Agencer_Controles_Checkbox(ByVal p_blnActif As Boolean)
                chk_Affiche_Alerte.Enabled = p_blnActif

                chk_Affiche_Couleur_Transition.Enabled = p_blnActif
                ' Visibility of the transition-colour option depends only on the registry flag,
                ' not on p_blnActif.
                chk_Affiche_Couleur_Transition.Visible = _oPlanning.SysRegistre.Mode_Temps_Transition

                ' This override runs after the registry-based line above, so on marker plannings
                ' these three options stay hidden even when the registry flag is set.
                If _oPlanning.Type_Planning = eTypePlanning.eTypePlanningMarqueur Then
                    chk_Affiche_Jauge.Visible = False
                    chk_Affiche_liens_directs.Visible = False
                    chk_Affiche_Couleur_Transition.Visible = False
                End If

                ' Enabled is still assigned to boxes hidden above; Visible and Enabled are set
                ' independently.
                chk_Affiche_Grille.Enabled = p_blnActif
                chk_Affiche_Jauge.Enabled = p_blnActif
                chk_Affiche_liens_directs.Enabled = p_blnActif
                chk_Affiche_Verrou.Enabled = p_blnActif

                ' There is one colour check box per task line, matching the five layers.
                chk_Couleur_Layer_1.Enabled = p_blnActif
                chk_Couleur_Layer_2.Enabled = p_blnActif
                chk_Couleur_Layer_3.Enabled = p_blnActif
                chk_Couleur_Layer_4.Enabled = p_blnActif
                chk_Couleur_Layer_5.Enabled = p_blnActif


                chk_Echelle_Temps_Condensee.Enabled = p_blnActif

                chk_Rest_Apres.Enabled = p_blnActif
                chk_Rest_Avant.Enabled = p_blnActif
                chk_Active_A_Planifier.Enabled = p_blnActif

                chk_Rest_Ressource.Enabled = p_blnActif

                ' There are ten marker visibility check boxes, all switched together.
                chk_VisuMarqueur_1.Enabled = p_blnActif
                chk_VisuMarqueur_2.Enabled = p_blnActif
                chk_VisuMarqueur_3.Enabled = p_blnActif
                chk_VisuMarqueur_4.Enabled = p_blnActif
                chk_VisuMarqueur_5.Enabled = p_blnActif
                chk_VisuMarqueur_6.Enabled = p_blnActif
                chk_VisuMarqueur_7.Enabled = p_blnActif
                chk_VisuMarqueur_8.Enabled = p_blnActif
                chk_VisuMarqueur_9.Enabled = p_blnActif
                chk_VisuMarqueur_10.Enabled = p_blnActif
            End Sub

            ''' <summary>
            ''' Switches the inactivity-colour pair (rdo_ prefix) and the task-colour and
            ''' date/period restriction radios (rad_ prefix).
            ''' </summary>
            Private Sub Formulaire_Agencer_Controles_RadioBouton(ByVal p_blnActif As Boolean)

                rdo_Couleur_Degrade_Inactivite.Enabled = p_blnActif
                rdo_Couleur_Uni_Inactivite.Enabled = p_blnActif

                rad_Couleur_Degrade.Enabled = p_blnActif
                rad_Couleur_Uni.Enabled = p_blnActif
                rad_Rest_Apres_Date.Enabled = p_blnActif
                rad_Rest_Apres_Periode.Enabled = p_blnActif
                rad_Rest_Avant_Date.Enabled = p_blnActif
                rad_Rest_Avant_Periode.Enabled = p_blnActif
            End Sub
#End Region
#End Region

        End Class
    End Namespace
End Namespace
