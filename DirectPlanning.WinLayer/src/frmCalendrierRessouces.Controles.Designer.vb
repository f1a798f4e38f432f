Partial Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

    Friend WithEvents pan_Haut As System.Windows.Forms.Panel
    Friend WithEvents tsm_Principal As System.Windows.Forms.ToolStrip
    Friend WithEvents gri_Calendrier As CalreVo.Controls.VSDataGridView
    Friend WithEvents pan_Detail As System.Windows.Forms.Panel
    Friend WithEvents pan_Detail_Jours As System.Windows.Forms.Panel
    Friend WithEvents pic_Jour_7_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_6_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_5_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_7_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_6_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_5_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_4_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_3_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_2_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_1_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_4_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_3_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_2_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents pic_Jour_1_Modif As System.Windows.Forms.PictureBox
    Friend WithEvents txt_Jour_7 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Jour_6 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Jour_5 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Jour_4 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Jour_3 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Jour_2 As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Jour_1 As CalreVo.Controls.VSTextBox
    Friend WithEvents pan_Detail_Semaines As System.Windows.Forms.Panel
    Friend WithEvents pic_Semaine_Hebdo_Efface As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_Periode_Calendrier As System.Windows.Forms.Label
    Friend WithEvents lbl_Nom_Calendrier As System.Windows.Forms.Label
    Friend WithEvents txt_Semaine_Hebdo As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Semaine_Annuelle As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_Affiche_Masque_Detail As System.Windows.Forms.Button
    Friend WithEvents pan_Legende_Exception As System.Windows.Forms.Panel
    Friend WithEvents lbl_Legende_Exception As System.Windows.Forms.Label
    Friend WithEvents pan_Legende_Impose As System.Windows.Forms.Panel
    Friend WithEvents lbl_Legende_Impose As System.Windows.Forms.Label
    Friend WithEvents pan_Legende_Herite As System.Windows.Forms.Panel
    Friend WithEvents lbl_Legende_Herite As System.Windows.Forms.Label
    Friend WithEvents pan_Bas As System.Windows.Forms.Panel
    Friend WithEvents tsb_Selection_Periode As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsb_Selection_Machine As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsb_Semaines_Type As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Jours_Type As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsb_Effacer As System.Windows.Forms.ToolStripButton

End Class
