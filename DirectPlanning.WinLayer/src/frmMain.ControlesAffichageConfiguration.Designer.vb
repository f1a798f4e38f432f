Partial Class frmMain
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents rbtEdition_Non_Verrouiller As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Edition_Action_Tache As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtEdition_Detail_Tache As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Marqueurs As System.Windows.Forms.RibbonButton
    Friend WithEvents rbsEdition_Action_Tache_Separator_1 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents rbtEdition_Subdiviser As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Caler_A_Gauche As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEdition_Caler_A_Droite As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Affichage_Modes As System.Windows.Forms.RibbonPanel
    Friend WithEvents rpl_Affichage_Options As System.Windows.Forms.RibbonPanel
    Friend WithEvents rcbAffichage_Affichage As System.Windows.Forms.RibbonComboBox
    Friend WithEvents rcbAffichage_Couleur As System.Windows.Forms.RibbonComboBox
    Friend WithEvents rckAffichage_Vue_Globale As System.Windows.Forms.RibbonCheckBox
    Friend WithEvents rckAffichage_Liens_Directs As System.Windows.Forms.RibbonCheckBox
    Friend WithEvents rckAffichage_Messages_Alerte As System.Windows.Forms.RibbonCheckBox
    Friend WithEvents rckAffichage_Temps_Condenser As System.Windows.Forms.RibbonCheckBox
    Friend WithEvents rpl_Planification_Aide As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtPlanification_Aide_Planification As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator2 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents rbtPlanification_Calage_Gauche As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtPlanification_Calage_Droite As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtPlanification_Configurer_Dates As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Planification_Ordonnancement As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtPlanification_Ordonnancement As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Planification_Histogramme As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtPlanification_Histogramme As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Donnees_Principales As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtDonnees_Ressources As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtDonnees_GroupeRessource As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtEntites_Entites As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtDonnees_Technique As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Calendrier As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtCalendriers_Jour_Type As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtCalendriers_Semaines_Type As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtCalendriers_Divers As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Configuration_Administration As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtConfiguration_Utilisateurs As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Condiguration_Donnees As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtConfiguration_Entites As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtConfiguration_Technique As System.Windows.Forms.RibbonButton
    Friend WithEvents rpl_Configuration_Affichage As System.Windows.Forms.RibbonPanel
    Friend WithEvents rbtConfiguration_Affichage As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtConfiguration_Listes As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Ouvrir As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Recent As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Importer As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Rafraichir As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Signaler As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Sauver As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Annuler As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Retablir As System.Windows.Forms.RibbonButton
    Friend WithEvents rbtQuick_Apercu As System.Windows.Forms.RibbonButton

End Class
