#Region "Imports"
Imports DirectPlanning.BusinessLayer
Imports NETRONIC.XGantt
Imports DirectPlanning.ToolsLayer
Imports DirectPlanning.DataLayer

Imports DirectPlanning.ToolsLayer.Serializer.MySerialize

Imports DirectPlanning.DataLayer.Cst
Imports DirectPlanning.DataLayer.New_File
Imports System.ComponentModel

#End Region
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGanttIndus
    Inherits frmGantt

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pop_Tache_Planifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Non_Planifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Terminer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Non_Terminer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Verrouiller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Non_Verrouiller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Coller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Diagramme_NaviguerVueGlobale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Tache_Dupliquer_Immediat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Projection_Autres As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_AllerDateJour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_Aller As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_AllerDebutPlanif As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_AllerFinPlanif As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pop_Echelle_sep_Aller As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pop_Tache_Lier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popCalendrierEchelle As System.Windows.Forms.ToolStripMenuItem

#Region "Variables publiques du module"

    ''' <summary>
    ''' Integer fields start at 0 and are not reset by their declaration, so they keep their last
    ''' value between uses until the code sets them again.
    ''' </summary>
    Private _NodeModifying_cptNode1 As Integer
    'Compteur des noeuds 
    Private _NodeModifying_cptNode2 As Integer
    'Compteur des noeuds 

    Private _NodeCreating_cptNode1 As Integer
    'Compteur des noeuds 
    Private _NodeCreating_cptNode2 As Integer
    'Compteur des noeuds 
    Private _NodeCreating_cptNodeTotal As Integer
    'Compteur des noeuds 

    Private _NodeModifying_Changement_Projection As Boolean
    ''' <summary>
    ''' This is a DialogResult rather than a Boolean, so its default value is DialogResult.None,
    ''' which is distinct from every answer a message box returns.
    ''' </summary>
    Private _NodeModifying_Changement_Groupe_Ressource_Accepte As DialogResult
    ''' <summary>
    ''' This also defaults to DialogResult.None, so it can be told apart from Yes, No or Cancel.
    ''' </summary>
    Private _NodeModifying_Changement_Ressource_Non_Compatible_Accepte As DialogResult
    ''' <summary>
    ''' This starts as False and keeps its last value until the code resets it.
    ''' </summary>
    Private _NodeModifying_Resize_Effectue As Boolean
    ''' <summary>
    ''' This is a Microsoft.VisualBasic.Collection, so its items are indexed from 1 and not from 0;
    ''' it is Nothing until it is created.
    ''' </summary>
    Private _NodeModifying_colRowTacheModifiees As Collection
    ''' <summary>
    ''' Point is a structure, so this is never Nothing and starts at (0, 0), which cannot be told
    ''' apart from a real click at the origin.
    ''' </summary>
    Private _DiagramClicPoint As Point

#End Region

#Region " Variables "
    ''' <summary>
    ''' Menus contextuel repésentant les marqueurs
    ''' </summary>
    ''' <remarks></remarks>
    Private _tab_pop_Tache_Marqueur As ToolStripMenuItem()
    ''' <summary>
    ''' The array is Nothing until it is allocated, so reading an element before that throws.
    ''' </summary>
    Private _TabMessage As Boolean()

    ''' <summary>
    ''' This holds Nothing until a warning form is assigned, so calls through it must check first.
    ''' </summary>
    Private _frmAvert As frmAvertissementTache

    ''' <summary>
    ''' The list is Nothing until it is created, so adding to it before that throws.
    ''' </summary>
    Private _TabNodeModifier As List(Of sNodeModifier)

    ''' <summary>
    ''' The list is Nothing until it is created, and List(Of Integer) accepts duplicate values.
    ''' </summary>
    Private _tabTacheAjoutee As List(Of Integer)

    ''' <summary>
    ''' strCodeRessourceOrigine de cette variable est stocké le code de la ressource d'origine lors
    ''' d'un déplacement d'une tache vers une autre ressource
    ''' </summary>
    ''' <remarks></remarks>
    Private _strCodeRessourceOrigine As String

    ''' <summary>
    ''' True if the move in gantt is forbidden
    ''' </summary>
    ''' <remarks></remarks>
    Private _blnDeplacementInterdit As Boolean

    ''' <summary>
    ''' True if a modif of task is in progress
    ''' </summary>
    ''' <remarks></remarks>
    Private _blnUpdateModif As Boolean

    ''' <summary>
    ''' Begin date of the update
    ''' </summary>
    ''' <remarks></remarks>
    Private _dteDebutModif As Date

    Private _blnPasse As Boolean

    ''' <summary>
    ''' Id de la tache sur laquelle on est en cours de modification
    ''' </summary>
    ''' <remarks></remarks>
    Private _intTacheDeplacementModifier As Integer

#End Region

    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached, so raising it needs no
    ''' null check.
    ''' </summary>
    Public Event ClickGantt As ClickGanttEventHandler

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing is False when called from the finalizer, and other managed objects must not be
        ' touched then, so components are released only on an explicit Dispose; components stays
        ' Nothing when the designer added no component that needs it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs for both values of disposing so the base form can always release its own
        ' resources, and it comes after the components are released.
        MyBase.Dispose(disposing)
    End Sub
End Class
