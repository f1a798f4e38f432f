<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailModeAffichage
    Inherits DirectPlanning.WinLayer.frmDetailRoot

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents means VB moves any Handles-clause handlers to whatever
    ''' control is later assigned to the field, so replacing one at runtime keeps its handlers
    ''' attached. Friend makes each field reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents txt_Zone_Layer_1_C As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Zone_Layer_1_B As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Zone_Layer_1_A As CalreVo.Controls.VSTextBox
    ''' <summary>
    ''' While no entry is chosen, SelectedIndex is -1 and SelectedItem is Nothing, so code that
    ''' reads this combo box has to handle that state before using the selection.
    ''' </summary>
    Friend WithEvents cbo_Donnee_Couleur_Tache As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so it needs an explicit conversion to go into an Integer.
    ''' Setting it outside Minimum to Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents upd_Nb_Ligne_Par_Tache As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_Nb_Ligne_par_Tache As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Couleur_Layer_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Couleur_Layer_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Couleur_Layer_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Couleur_Layer_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Couleur_Layer_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Zone_Couleur_Tache As System.Windows.Forms.Label
    Friend WithEvents grp_MarqueursV As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Affiche_Grille As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Affiche_Jauge As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Affiche_Verrou As CalreVo.Controls.VSCheckBox
    ''' <summary>
    ''' Decimal Value, with the same range rule as upd_Nb_Ligne_Par_Tache.
    ''' </summary>
    Friend WithEvents upd_Num_Ligne_Alerte As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk_Affiche_Couleur_Transition As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Affiche_Alerte As CalreVo.Controls.VSCheckBox
    Friend WithEvents chk_Affiche_liens_directs As CalreVo.Controls.VSCheckBox
    Friend WithEvents lbl_Couleur_Degrade As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons only exclude each other within the same parent container. This pair and the
    ''' rdo_ Inactivite pair each need their own parent so they do not interfere.
    ''' </summary>
    Friend WithEvents rad_Couleur_Degrade As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Radio buttons in one container can all be unchecked, for instance before either has been
    ''' set. Code that reads this pair must decide what to do when neither rad_Couleur_Uni nor
    ''' rad_Couleur_Degrade is checked.
    ''' </summary>
    Friend WithEvents rad_Couleur_Uni As System.Windows.Forms.RadioButton
    Friend WithEvents pan_Tache_Haut As System.Windows.Forms.Panel
    Friend WithEvents pan_Tache_Bas As System.Windows.Forms.Panel
    Friend WithEvents Ctl_SchemaTache As DirectPlanning.WinLayer.ctlSchemaTache
    Friend WithEvents chk_Echelle_Temps_Condensee As CalreVo.Controls.VSCheckBox
    Friend WithEvents ong_Affichage_Rest As System.Windows.Forms.TabPage
    Friend WithEvents grp_Rest_Avant As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' CheckedChanged is raised both when the user clicks and when Checked is assigned in code. Any
    ''' handler tied to this box therefore also runs while stored values are being copied into the
    ''' form.
    ''' </summary>
    Friend WithEvents chk_Rest_Avant As System.Windows.Forms.CheckBox
    Friend WithEvents rad_Rest_Avant_Periode As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Rest_Avant_Date As System.Windows.Forms.RadioButton
    Friend WithEvents dat_Rest_Avant As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents txt_Rest_Avant_Periode As CalreVo.Controls.VSTextBox
    Friend WithEvents grp_Rest_Apres As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Rest_Apres_Periode As CalreVo.Controls.VSTextBox
    Friend WithEvents dat_Rest_Apres As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents rad_Rest_Apres_Periode As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Rest_Apres_Date As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The same applies to chk_Rest_Apres and chk_Rest_Ressource: assigning Checked in code raises
    ''' CheckedChanged just as a click does.
    ''' </summary>
    Friend WithEvents chk_Rest_Apres As System.Windows.Forms.CheckBox
    Friend WithEvents tvw_Ressource As DirectPlanning.WinLayer.ctlRessourceTreeView
    Friend WithEvents chk_Rest_Ressource As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Setting a GroupBox's Enabled to False disables every child control with it, but the children
    ''' keep their current values and selections.
    ''' </summary>
    Friend WithEvents grp_Ressource As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' SelectedIndexChanged is raised when the index is set in code as well as by the user. While
    ''' nothing is chosen the index is -1, which also holds for cbo_Rest_Avant_Periode.
    ''' </summary>
    Friend WithEvents cbo_Rest_Apres_Periode As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_Rest_Avant_Periode As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Couleur_Inactivite As CalreVo.Controls.VSTextBox
    Friend WithEvents lin_Zone_Couleur_Inactivite As CalreVo.Controls.VSLine
    Friend WithEvents rdo_Couleur_Degrade_Inactivite As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Couleur_Uni_Inactivite As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Couleur_Inactivite As System.Windows.Forms.Label
    Friend WithEvents ong_Affichage_Echelle As System.Windows.Forms.TabPage
    Friend WithEvents pnl_Echelles As System.Windows.Forms.Panel
    Friend WithEvents lbl_Zoom_Commentaire As System.Windows.Forms.Label
    Friend WithEvents lbl_Coefficient_Zoom_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Coefficient_Zoom_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Coefficient_Zoom_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Coefficient_Zoom_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Coefficient_Zoom_1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Label.Text is a String, so a number written through ToString follows the current culture.
    ''' For example, 89.25 appears as 89,25 under a culture that uses a comma separator.
    ''' </summary>
    Friend WithEvents lbl_Resultat_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Resultat_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Resultat_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Resultat_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Resultat_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Etiquette_Zoom_D_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Etiquette_Zoom_G_1 As System.Windows.Forms.Label
    ''' <summary>
    ''' TrackBar.Value is an Integer that must lie between Minimum and Maximum. Setting it outside
    ''' that range throws ArgumentOutOfRangeException, so clamp any stored value first.
    ''' </summary>
    Friend WithEvents trk_Zoom_1 As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_Etiquette_Zoom_D_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Etiquette_Zoom_G_2 As System.Windows.Forms.Label
    ''' <summary>
    ''' trk_Zoom_2 through trk_Zoom_5 follow the same Minimum to Maximum rule as trk_Zoom_1.
    ''' ValueChanged is raised on any change of Value, including assignments in code, whereas Scroll
    ''' is raised only when the thumb is moved with the mouse or keyboard.
    ''' </summary>
    Friend WithEvents trk_Zoom_2 As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_Etiquette_Zoom_D_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Etiquette_Zoom_G_3 As System.Windows.Forms.Label
    Friend WithEvents trk_Zoom_3 As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_Etiquette_Zoom_D_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Etiquette_Zoom_G_4 As System.Windows.Forms.Label
    Friend WithEvents trk_Zoom_4 As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_Etiquette_Zoom_D_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Etiquette_Zoom_G_5 As System.Windows.Forms.Label
    Friend WithEvents trk_Zoom_5 As System.Windows.Forms.TrackBar
    Friend WithEvents VsLine12 As CalreVo.Controls.VSLine
    Friend WithEvents lbl_Niveau_Zoom_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Niveau_Zoom_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Niveau_Zoom_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Niveau_Zoom_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Niveau_Zoom_1 As System.Windows.Forms.Label
    Friend WithEvents VsLine11 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine10 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine9 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine8 As CalreVo.Controls.VSLine
    ''' <summary>
    ''' Assigning a new Image to a PictureBox does not dispose the image it held before. Whoever
    ''' created that earlier image stays responsible for releasing it.
    ''' </summary>
    Friend WithEvents img_Zoom_1 As System.Windows.Forms.PictureBox
    Friend WithEvents VsLine2 As CalreVo.Controls.VSLine
    Friend WithEvents lbl_Nom_Zoom_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nom_Zoom_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nom_Zoom_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Nom_Zoom_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Resultat As System.Windows.Forms.Label
    Friend WithEvents btn_Echelle_Defaut As System.Windows.Forms.Button
    Friend WithEvents lin_Echelle_Temps As CalreVo.Controls.VSLine
    Friend WithEvents lbl_Nom_Zoom_1 As System.Windows.Forms.Label
    Friend WithEvents img_Zoom_5 As System.Windows.Forms.PictureBox
    Friend WithEvents img_Zoom_4 As System.Windows.Forms.PictureBox
    Friend WithEvents img_Zoom_3 As System.Windows.Forms.PictureBox
    Friend WithEvents img_Zoom_2 As System.Windows.Forms.PictureBox
    Friend WithEvents VsLine3 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine4 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine5 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine6 As CalreVo.Controls.VSLine
    Friend WithEvents VsLine7 As CalreVo.Controls.VSLine
    Friend WithEvents chk_Active_A_Planifier As CalreVo.Controls.VSCheckBox

    ''' <summary>
    ''' Column properties on a typed DataRow throw StrongTypingException when the underlying value
    ''' is DBNull, so nullable columns need their IsXxxNull check first. Edits to the row set its
    ''' RowState to Modified and stay pending until AcceptChanges or an adapter update.
    ''' </summary>
    Private _RowModif As dsModeAffichage0.MODE_AFFICHAGERow
    Private _AppModeAffichage As AppLayer.claAppModeAffichage
    Private _ds_ListeChamp As dsListeChamp0

    ''' <summary>
    ''' ArrayList.Equals compares references. Telling whether this list and another hold the same
    ''' items needs an element-by-element comparison.
    ''' </summary>
    Private _Ressource_SelectedList_Origine As ArrayList
    ''' <summary>
    ''' Like the resource list, this ArrayList stores items as Object, and Contains or IndexOf match
    ''' them through Equals. If this field and the list it is compared against are the same
    ''' instance, any comparison finds no difference, so the original selection has to be held in a
    ''' separate list.
    ''' </summary>
    Private _Groupe_SelectedList_Origine As ArrayList


    ''' <summary>
    ''' COEFF_1_VAL, COEFF_G1_VAL and COEFF_G2_VAL are Integer, but COEFF_2_VAL is Double. Any
    ''' expression that uses it is evaluated as Double. VB's / operator returns Double even for two
    ''' Integers, so only \ gives integer division. The values keep fixed ratios: 360 is 60 × 6, and
    ''' 8640 is 24 × 360. Check them whenever one constant changes.
    ''' </summary>
    Private Const COEFF_1_VAL As Integer = 6
    ''' <summary>
    ''' A Double result converted back with CInt uses round-half-to-even. For example, 2 ×
    ''' COEFF_2_VAL is 178.5, and CInt(178.5) gives 178, while 3 × COEFF_2_VAL is 267.75, which
    ''' gives 268.
    ''' </summary>
    Private Const COEFF_2_VAL As Double = 89.25
    Private Const COEFF_G1_VAL As Integer = 360
    ''' <summary>
    ''' Integer division truncates. For example, 1000 \ COEFF_G1_VAL is 2, while 1000 / COEFF_G1_VAL
    ''' is the Double 2.777…. Likewise, 20000 \ COEFF_G2_VAL is 2, with 2720 left over that 20000
    ''' Mod COEFF_G2_VAL returns.
    ''' </summary>
    Private Const COEFF_G2_VAL As Integer = 8640

    ''' <summary>
    ''' Like every Boolean field, this starts as False until something assigns it.
    ''' </summary>
    Private _blnCheckChange As Boolean

End Class
