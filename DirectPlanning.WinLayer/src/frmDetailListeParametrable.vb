Imports System.Xml.XPath
Imports Microsoft.Office.Interop
Imports DirectPlanning.BusinessObjectsLayer
Imports DirectPlanning.WinLayer.frmWinApp

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailListeParametrable
    Inherits DirectPlanning.WinLayer.frmDetailRoot

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Pop_Tache_Marqueur_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Marqueurs_sep_vertical As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Pop_Tache_Marqueur_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pop_Tache_Marqueur_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_sep_Marqueurs As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_Planifier_Liste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Planifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Non_Planifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Terminer_Liste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Terminer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Non_Terminer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Verrouiller_Liste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Verrouiller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Non_Verrouiller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Sep_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_Deplacer_Vers_Machine_Compatible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_24h00 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_48h00 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_1_Semaine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_2_Semaines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_Sep_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_Reporter_Date As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_Plusieurs_Heures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_Plusieurs_Jours As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Reporter_Plusieurs_Semaines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_24h00 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_48h00 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_1_Semaine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_2_Semaines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_Sep_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_Dupliquer_Date As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_Plusieurs_Heures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_Plusieurs_Jours As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_Plusieurs_Semaines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_sep_SousDiagramme As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_Supprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Diviser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_Uniq_Alerte_Marqueur As System.Windows.Forms.CheckBox
    Friend WithEvents flp_Alerte As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txt_Nom_liste As CalreVo.Controls.VSTextBox
    Friend WithEvents pop_Tache_Dupliquer_Endroit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chk_Uniq_AControler As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Uniq_Import As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_asterix As System.Windows.Forms.Label
    Friend WithEvents btn_ts_Actions_Calculer As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A split button raises ButtonClick for its main part and opens a drop-down from its arrow. A
    ''' direct click and a choice from the list therefore go through separate handlers.
    ''' </summary>
    Friend WithEvents btn_ts_Actions_Export As System.Windows.Forms.ToolStripSplitButton

#Region " Variables privées"
    Private _Win_Print As claWinPrint


    Private _oListeParam As DirectPlanning.AppLayer.claAppListeParamTache

    'Ces variables sont valuées si cette forme est ouverte via des boutons sur la boîte à outil appliquant des critères pré enregistrés à la liste
    '(ex: Commandes importées en retard)
    'Elles permettent de savoir si la porte et la zone de donnée de critère doivent être forcées et à quel code libellé passer le focus
    Private _Portee_Forcee As ePorteeRessource
    Private _ZoneDonnee_Forcee As claZoneDonnee

    Private _dt_ChampRef As dsListeConfig.dtListeChampDataTable
    ''' <summary>
    ''' As with any DataView, a sort or row filter set here leaves the rows of the underlying table
    ''' untouched.
    ''' </summary>
    Private _dv_ChampSelect As DataView

    Private _dt_Groupe As dsListeConfig.dtListeGroupeDataTable

    Private _RowModif As dsListeParametrable0.LISTE_PARAMETRABLERow

    Private _oAffichageActif As claGanttAffichage   'Contient les informations d'affichage du grid actif

    ''' <summary>
    ''' ArrayList holds Object items, so every read needs a cast. A wrongly typed element fails only
    ''' at run time, not at compile time.
    ''' </summary>
    Private _list_Rest_Affichage_Groupe As ArrayList
    Private _list_Rest_Affichage_Ressource As ArrayList


    Private _blnMasquerAPlanifier As Boolean

    'Permet de connaitre les paramètres présent à l'ouverture de la fenêtre afin de savoir s'il y a eu des modifications depuis
    Private _oXML_Origine As claXMLListeParamTache

    'Ces variables contiennent les paramètres utilisés pour l'export Excel ou Word
    'Mais elles ne sont valuées qu'une fois Excel ou word ouvert par le client
    Private _Id_TypeExport As eTypeExportFichier

    Private _ds_Liste As DataSet
    ''' <summary>
    ''' Sorting or filtering this view changes only what it exposes. The rows held in _ds_Liste stay
    ''' as they are.
    ''' </summary>
    Private _dv_Liste As DataView

    'Système de révision:
    'Flag pour différencier l'action Mettre en évidence de l'action Filter


    Private _strNomListe As String

    'Grâce à cette constante, on peut modifier le nombre maximum de filtre (ex: afficher seulement 3 filtres) à un seul endroit
    Private Const _ctMaxFiltres As Integer = 9
#End Region

#Region " Evenements publics"
    Public Event Actualise_Liste As Actualise_ListeEventHandler
    ''' <summary>
    ''' This is the class's own event, separate from the inherited FormClosing event. Subscribing to
    ''' one does not hook the other.
    ''' </summary>
    Public Event Form_Closing As Form_ClosingEventHandler

#End Region

#Region " Variables publiques"

    ''' <summary>
    ''' This field is Private, whatever the region title says. Only members of this class can read
    ''' or set it.
    ''' </summary>
    Private _strTriCol As String
#End Region

End Class
