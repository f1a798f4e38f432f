' Declares the designer side of a chart form. It holds the control fields: check boxes for series
' and diagram choices, month/week/day radio buttons, start and end date pickers, a resource tree,
' a chart flow panel, and toolbar buttons for print, preview, export and refresh. It also holds
' private state for display options, node arrays and printing. Dispose releases the designer's
' component container before the base form tears itself down.
Imports CalreVo.Kernel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmHistogrammeCharge
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the
        ' form's own handles are still released.
        Try
            ' The container is released only on an explicit Dispose call (disposing True), not
            ' during finalization, and is skipped when it is Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents chk_capacite As System.Windows.Forms.CheckBox
    Friend WithEvents chk_disponibilite As System.Windows.Forms.CheckBox
    Friend WithEvents chk_chargeAplanif As System.Windows.Forms.CheckBox
    Friend WithEvents gpr_echelle As System.Windows.Forms.GroupBox
    Friend WithEvents opt_mois As System.Windows.Forms.RadioButton
    Friend WithEvents opt_semaine As System.Windows.Forms.RadioButton
    Friend WithEvents opt_jour As System.Windows.Forms.RadioButton
    Friend WithEvents dat_fin As System.Windows.Forms.DateTimePicker
    Friend WithEvents dat_debut As System.Windows.Forms.DateTimePicker
    Friend WithEvents pan_selection As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lbl_voletSelection As System.Windows.Forms.Label
    Friend WithEvents btn_imprimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_exportExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_actualiser As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_fermer As System.Windows.Forms.Button
    Friend WithEvents trv_Ressource As DirectPlanning.WinLayer.ctlRessourceTreeView
    Friend WithEvents lbl_au As System.Windows.Forms.Label
    Friend WithEvents lbl_du As System.Windows.Forms.Label
    Friend WithEvents chk_diagrammeSection As System.Windows.Forms.CheckBox
    Friend WithEvents chk_diagrammeMachine As System.Windows.Forms.CheckBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents btn_Apercu As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pan_bas As System.Windows.Forms.Panel
    Friend WithEvents pan_gauche As System.Windows.Forms.Panel
    Friend WithEvents flp_Graphique As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btn_ts_Actions_Export As System.Windows.Forms.ToolStripSplitButton

#Region "1. Déclaration des variables"

    '1.1 Variables de classe

    Private v_charge As Boolean
    Private v_dispo As Boolean
    Private v_capacite As Boolean
    Private v_chargeAplanif As Boolean
    Private v_echelle As Integer
    Private v_afficheValeurCharge As Boolean
    Private v_afficheValeurChargeAplanif As Boolean
    Private v_afficheValeurDispo As Boolean
    Private v_afficheValeurCapacite As Boolean

    ''' <summary>
    ''' Jagged array in which each outer entry holds its own array of TYPE_NODE, so inner lengths
    ''' can differ per entry.
    ''' </summary>
    Private v_tabNode()() As TYPE_NODE 'tableau de tableaux de noeuds
    Private v_tabNbNode() As Integer 'tableau des nombres de noeuds
    Private v_NbRessource As Integer
    Private v_tabRessource() As String   'tableau contenant les IDs ressources

    ''' <summary>
    ''' Same shape as v_tabNode, v_tabNbNode and v_tabRessource, kept as a separate set so the two
    ''' groups of nodes do not overwrite each other.
    ''' </summary>
    Private v_tabNodeAplanif()() As TYPE_NODE 'tableau de tableaux de noeuds à planifier
    Private v_tabNbNodeAplanif() As Integer 'tableau des nombres de noeuds à planifier
    Private v_tabRessourceAplanif() As String   'tableau contenant les IDs ressources

    '1.2 Variables de procédure
    Private _blnPremierArea As Boolean
    Private _blnSauvegarde As Boolean

    ''' <summary>
    ''' Printing state: the helper object, the current vertical position, and the chart being
    ''' printed.
    ''' </summary>
    Private _Win_Print As claWinPrint
    Private _printYcourant As Integer
    Private _printChart As CtlChart

    Private _chrono As AppLayer.claAppChronoDP

#End Region

End Class
