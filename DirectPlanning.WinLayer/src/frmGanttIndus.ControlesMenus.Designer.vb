Partial Class frmGanttIndus
    Inherits DirectPlanning.WinLayer.frmGantt

    Friend WithEvents obj_gantt As NETRONIC.XGantt.VcGantt

    'contextmenu
    Friend WithEvents popr_Tache As System.Windows.Forms.ContextMenuStrip

    Friend WithEvents pop_Tache_sep_Marqueurs As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_sep_SousDiagramme As System.Windows.Forms.ToolStripSeparator

    'pop_Tache
    Friend WithEvents pop_Tache_Copier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Couper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Supprimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Detail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Diviser As System.Windows.Forms.ToolStripMenuItem

    'pop_Lien
    Friend WithEvents popr_Lien As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_Lien_Modifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Lien_Supprimer As System.Windows.Forms.ToolStripMenuItem

    'pop_Diagramme
    Friend WithEvents popr_Diagramme As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pop_Diagramme_Coller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Diagramme_sep_Rechercher As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Diagramme_Rechercher As System.Windows.Forms.ToolStripMenuItem
    'pop Projection & echelle
    Friend WithEvents popr_Projection As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents popr_Echelle As System.Windows.Forms.ContextMenuStrip
    'diag
    Friend WithEvents pop_Diagramme_Calendrier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Diagramme_sep_TempsTransition As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents pop_Diagramme_ModeSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Diagramme_ModeCreationTache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Diagramme_ModeCreationLien As System.Windows.Forms.ToolStripMenuItem

    'pop Projection
    Friend WithEvents pop_Projection_Groupement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Projection_Projection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Projection_sep_Recherche As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Projection_Rechercher As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Projection_Charge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Projection_Calendrier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Projection_TempsTransition As System.Windows.Forms.ToolStripMenuItem

    'pop Echelle
    Friend WithEvents pop_Echelle_DebutOrdo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_FinOrdo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_sep_FinOrdo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Echelle_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_5 As System.Windows.Forms.ToolStripMenuItem

End Class
