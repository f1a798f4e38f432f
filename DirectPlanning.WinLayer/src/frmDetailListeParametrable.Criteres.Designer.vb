Imports DirectPlanning.BusinessLayer
Imports CalreVo.VSControl10
Imports CalreVo.VSKernel10


Partial Class frmDetailListeParametrable
    Inherits DirectPlanning.WinLayer.frmDetailRoot

    Friend WithEvents txt_Filtre5 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre4 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre3 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre2 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents txt_Filtre1 As CalreVo.Controls.VSFilterTextBox
    Friend WithEvents ong_Criteres As System.Windows.Forms.TabPage
    Friend WithEvents grp_Options As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Uniq_Alerte_RisqueRetard As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Verrouille As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Alerte As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Inclure_NonPlanifie As System.Windows.Forms.CheckBox
    Friend WithEvents ongr_Liste As System.Windows.Forms.TabControl
    Friend WithEvents grp_Rest_Apres As System.Windows.Forms.GroupBox
    Friend WithEvents cbo_Rest_Apres_Periode As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Rest_Apres_Periode As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_Rest_Apres As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents rad_Rest_Apres_Periode As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Rest_Apres_Date As System.Windows.Forms.RadioButton
    Friend WithEvents grp_Rest_Avant As System.Windows.Forms.GroupBox
    Friend WithEvents cbo_Rest_Avant_Periode As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Rest_Avant_Periode As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_Rest_Avant As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents rad_Rest_Avant_Periode As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Rest_Avant_Date As System.Windows.Forms.RadioButton
    Friend WithEvents chk_Inclure_Termine As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Alerte_CycleSysteme As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Alerte_Manuelle As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Alerte_TropTot As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Alerte_Retard As System.Windows.Forms.CheckBox
    Friend WithEvents lin_Voir_uniquement As CalreVo.Controls.VSLine
    Friend WithEvents lin_Options As CalreVo.Controls.VSLine
    Friend WithEvents chk_Rest_Apres As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Rest_Avant As System.Windows.Forms.CheckBox
    Friend WithEvents txt_PageBreak As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Sort0 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Sort1 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Sort2 As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_Rest_Ressource As System.Windows.Forms.CheckBox
    Friend WithEvents grp_Ressource As System.Windows.Forms.GroupBox
    Friend WithEvents tvw_Ressources As DirectPlanning.WinLayer.ctlRessourceTreeView
    Friend WithEvents lbl_Rest_Avant_Affichage As System.Windows.Forms.Label
    Friend WithEvents lbl_Rest_Ressource_Affichage As System.Windows.Forms.Label
    Friend WithEvents lbl_Rest_Apres_Affichage As System.Windows.Forms.Label
    Friend WithEvents pan_Boutons_Resultat As System.Windows.Forms.Panel
    Friend WithEvents lbl_Compteur As System.Windows.Forms.Label
    Friend WithEvents btn_MettreEnEvidence As System.Windows.Forms.Button
    Friend WithEvents btn_Filtrer As System.Windows.Forms.Button
    Friend WithEvents btn_Centrer As System.Windows.Forms.Button
    Friend WithEvents btn_Fermer As System.Windows.Forms.Button
    Friend WithEvents btn_Modifier As System.Windows.Forms.Button
    Friend WithEvents popr_Tache As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_Tache_Detail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Marqueurs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_4 As System.Windows.Forms.ToolStripMenuItem
End Class
