' Classe de ressources fortement typée des images du programme (My.Resources.Images) : les
' images de Images.resx sont des images vides, les originales manquent.

Namespace My.Resources

    Friend Class Images

#Region " Déclarations "

        Private Shared _oResourceManager As Global.System.Resources.ResourceManager

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Gestionnaire des ressources "DirectPlanning.WinLayer.Images", créé au premier appel.
        ''' </summary>
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _oResourceManager Is Nothing Then
                    _oResourceManager = New Global.System.Resources.ResourceManager("DirectPlanning.WinLayer.Images", GetType(Images).Assembly)
                End If
                Return _oResourceManager
            End Get
        End Property

#End Region

#Region " Images "

        Friend Shared ReadOnly Property action_annuler16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("action_annuler16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property action_valider16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("action_valider16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property actualiser32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("actualiser32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Blue2_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Blue2_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Blue2_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Blue2_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Blue32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Blue32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Green2_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Green2_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Green2_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Green2_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Grey16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Grey16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Grey32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Grey32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Orange16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Orange16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Orange32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Orange32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Red2_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Red2_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Violet16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Violet16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Violet32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Violet32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Yellow16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Yellow16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Box_Yellow32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Box_Yellow32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cadenas_ferme16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cadenas_ferme16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cadenas_ferme24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cadenas_ferme24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cadenas_ouvert16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cadenas_ouvert16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cadenas_ouvert24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cadenas_ouvert24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cal_calendrier16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cal_calendrier16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cal_date16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cal_date16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cal_jour_type16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cal_jour_type16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cal_jour_type32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cal_jour_type32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cal_semaine_type16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cal_semaine_type16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cal_semaine_type32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cal_semaine_type32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_creer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_creer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_importer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_importer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_jour_ferie16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_jour_ferie16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_jour_ferie32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_jour_ferie32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_liste16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_liste16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_liste32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_liste32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_modifier16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_modifier16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_outils32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_outils32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property calendrier_supprimer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendrier_supprimer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property carre_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("carre_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property carre_2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("carre_2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property carre_3() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("carre_3"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Change_Couleur() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Change_Couleur"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Check_16_bleu() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Check_16_bleu"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property configure32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("configure32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property configure_Box_Green2_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("configure_Box_Green2_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Configure_Box_Orange32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Configure_Box_Orange32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property couleur_remplir16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("couleur_remplir16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property creer_tache16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("creer_tache16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property data_creer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_creer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property data_dupliquer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_dupliquer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property data_modifier16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_modifier16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property data_supprimer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_supprimer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property DirectPlanning32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DirectPlanning32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property DirectPlanning_DPL2_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DirectPlanning_DPL2_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property diviser16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("diviser16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property echelle1_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("echelle1_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property echelle2_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("echelle2_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property echelle3_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("echelle3_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property echelle4_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("echelle4_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property echelle5_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("echelle5_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_coller16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_coller16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_copier16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_copier16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_couper16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_couper16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_filter16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_filter16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_rechercher16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_rechercher16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_rechercher32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_rechercher32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property edit_supprimer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit_supprimer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property engrenage16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("engrenage16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property epurer32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("epurer32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_actualiser16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_actualiser16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_administration16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_administration16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_apercu16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_apercu16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_configurer_impression16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_configurer_impression16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_enregistrer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_enregistrer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_Excel16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_Excel16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_importer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_importer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_importer_alerte16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_importer_alerte16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_imprimer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_imprimer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_mode_consult16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_mode_consult16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_mode_modif16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_mode_modif16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_nouveau16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_nouveau16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_OpenOfficeCalc16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_OpenOfficeCalc16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_options() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_options"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_options32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_options32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_ouvrir16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_ouvrir16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_ouvrir_recent16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_ouvrir_recent16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_pdf16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_pdf16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_pdf32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_pdf32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_point_virgule() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_point_virgule"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_quitter16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_quitter16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fichier_signaler16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fichier_signaler16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_bas() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_bas"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_doubledroite() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_doubledroite"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_doublegauche() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_doublegauche"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_down_bleue32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_down_bleue32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_droite() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_droite"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_gauche() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_gauche"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_haut() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_haut"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Down16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Down16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Down32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Down32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_First16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_First16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_First2_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_First2_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Last16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Last16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Last2_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Last2_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_move() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_move"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_move16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_move16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Next16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Next16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Next32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Next32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Prev16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Prev16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set1_Prev32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set1_Prev32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set2_First16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set2_First16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set2_Last16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set2_Last16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set2_Next16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set2_Next16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property fleche_set2_Prev16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fleche_set2_Prev16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property graphique16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("graphique16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property graphique32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("graphique32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Help16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Help32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Information16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Information16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Information32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Information32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led00sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led00sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led01sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led01sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led02sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led02sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led03sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led03sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led04sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led04sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led05sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led05sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led06sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led06sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led07sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led07sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led08sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led08sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led09sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led09sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property led10sur10() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led10sur10"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Lien_Chevauchement_En() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lien_Chevauchement_En"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Lien_Chevauchement_Fr() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lien_Chevauchement_Fr"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Lien_Chevauchement_Projet_En() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lien_Chevauchement_Projet_En"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Lien_Chevauchement_Projet_Fr() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lien_Chevauchement_Projet_Fr"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Lien_Decalage_En() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lien_Decalage_En"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Lien_Decalage_Fr() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lien_Decalage_Fr"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property liste16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("liste16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property liste32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("liste32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property liste_calendriers16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("liste_calendriers16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property liste_calendriers32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("liste_calendriers32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property machine_differente() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("machine_differente"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property machine_identique() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("machine_identique"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property marqueur_tricolore16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("marqueur_tricolore16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property mode_affichage32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mode_affichage32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property mode_lien16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mode_lien16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property mode_select16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mode_select16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property mode_tache16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mode_tache16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property move_dupliquer16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("move_dupliquer16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property move_reporter16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("move_reporter16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property move_ressource16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("move_ressource16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property note16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("note16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property picker() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("picker"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_aide32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_aide32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_calage_droite16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_calage_droite16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_calage_gauche16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_calage_gauche16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_calage_sans16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_calage_sans16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_config_date32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_config_date32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_config_dates16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_config_dates16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property planification_ordo32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("planification_ordo32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property progression_max_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("progression_max_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property progression_min_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("progression_min_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Puce_A() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Puce_A"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Puce_C() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Puce_C"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Puce_D() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Puce_D"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Puce_P() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Puce_P"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Puce_R() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Puce_R"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property reduire() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reduire"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property restore() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("restore"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property select16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("select16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property select_add16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("select_add16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property select_add32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("select_add32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property temps_transition16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("temps_transition16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property temps_transition32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("temps_transition32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property User32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("User32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property zoom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("zoom"), Global.System.Drawing.Bitmap)
            End Get
        End Property

#End Region

    End Class

End Namespace
