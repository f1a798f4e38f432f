Partial Public Class frmDetailModeAffichage
    Inherits DirectPlanning.WinLayer.frmDetailRoot

#Region "Constantes"

    ' Couches du Gantt (5) et libellés par couche (3), comme _tab_Zone_Layer(4, 2) de frmGantt
    Private Const _cst_Nb_Layer_max As Integer = 5
    Private Const _cst_Nb_Libelle_max As Integer = 3

    ' Marqueurs 1 à 10 (CONFIG_MARQUEUR.NUM_MARQUEUR)
    Private Const cst_PAGE_MARQUEUR_NB_MARQUEUR_MAX As Integer = 10

    ' Tailles de texte : les 5 entrées de cbo_Taille_Texte / _tab_Taille_Texte ; G1 la première
    ' (taille des nouveaux modes), G5 la dernière (taille au-delà de toutes les entrées)
    Private Const cst_LARGEUR_MAX As Integer = 5
    Private Const COEFF_G1 As Integer = 0
    Private Const COEFF_G5 As Integer = cst_LARGEUR_MAX - 1

#End Region

End Class
