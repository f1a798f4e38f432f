<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailCalendrier
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbl_Jour6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Jour0 As System.Windows.Forms.Label
    Friend WithEvents lbl_TitreSemaine As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage6_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage6_3 As System.Windows.Forms.Label
    Friend WithEvents btn_Copier As System.Windows.Forms.Button
    Friend WithEvents btn_SemainesType As System.Windows.Forms.Button
    Friend WithEvents btn_JoursType As System.Windows.Forms.Button
    Friend WithEvents lbl_Plage6_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage6_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage6_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage5_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage5_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage5_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage5_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage5_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage4_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage4_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage4_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage4_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage4_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage3_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage3_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage3_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage3_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage3_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage2_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage2_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage2_2 As System.Windows.Forms.Label
    Friend WithEvents Panel_Droite As System.Windows.Forms.Panel
    Friend WithEvents lbl_Plage2_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage2_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage1_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage1_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage1_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage1_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage1_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage0_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage0_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage0_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage0_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType6 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType5 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType4 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType3 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType2 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Plage0_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_JourType0 As System.Windows.Forms.Label
    Friend WithEvents chk_JourType5 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_JourType6 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_JourType4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_JourType3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_JourType2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_JourType1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_JourType0 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_SemaineType1 As System.Windows.Forms.Label
    Friend WithEvents lin_Jours As CalreVo.Controls.VSLine
    Friend WithEvents chk_SemaineType1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX0 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX6 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX5 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Annees As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lis_Semaines As System.Windows.Forms.ListView
    Friend WithEvents Panel_Gauche As System.Windows.Forms.Panel
    Friend WithEvents Panel_Haut As System.Windows.Forms.Panel
    Friend WithEvents upd_Annee As System.Windows.Forms.NumericUpDown
    Friend WithEvents btn_ModeSaisie As System.Windows.Forms.Button
    Friend WithEvents btn_ModeListe As System.Windows.Forms.Button
    Friend WithEvents txt_FiltreSemaineType As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_FiltreJoursType As CalreVo.Controls.VSTextBox
    Friend WithEvents rdo_Filtre_Jour_Specifique As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Filtre_Semaine_Specifique As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Filtre_Semaine_Diff As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_Filtre_Tout_Voir As System.Windows.Forms.RadioButton
    Friend WithEvents lin_Haut As CalreVo.Controls.VSLine
    Friend WithEvents txt_Semaines_Type As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Libelle As CalreVo.Controls.VSTextBox
    Friend WithEvents chk_SemaineType_Annuelle As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Titre_Horaire_6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Semaine_Type1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Type_Semaine As System.Windows.Forms.Label

    Dim _blnSplitter_Droite As Boolean

    Private _blnCheckEnCours As Boolean

    Private _strSemaineFiltre As String
    Private _strJourFiltre As String

    Private _blnActualisePlanning As Boolean

    Private _DateVisualisee As Date

End Class
