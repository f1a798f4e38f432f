' The partial class holds the designer-side declarations of a detail form that derives from
' frmAdvDetailRoot. It declares a tab control with pages for information, realised work, technical
' elements, markers, constraints, notes and alerts, together with the panels, date boxes, check
' boxes and text boxes placed on them. Dispose frees the designer's component container before
' handing off to the base form. The class also holds private state fields and two public events,
' all declared here without code that reads or raises them.
Imports CalreVo.DirectPlanning.Data
Imports CalreVo.DirectPlanning.Base
Imports CalreVo.DirectPlanning.Base.BusinessRule
Imports CalreVo.Controls
Imports CalreVo.DirectPlanning.Tools
Imports CalreVo.DirectPlanning.WinTools
Imports CalreVo.DirectPlanning.WinLayer.frmDetailEntite

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmDetailTache
    Inherits frmAdvDetailRoot

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit dispose (disposing True) and only if the
        ' designer created one; during finalization other managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is always called, whatever the value of disposing, so it can release its
        ' own resources after the container is gone.
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnl_Informations As System.Windows.Forms.Panel
    ''' <summary>
    ''' A single tab control hosts the VSCustomTabPage fields declared next, including tab_Alertes
    ''' further down.
    ''' </summary>
    Friend WithEvents ctl_Onglets As CalreVo.Controls.VSCustomTabControl
    Friend WithEvents tab_Informations As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents tab_Realise As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents tab_Technique As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents tab_Marqueurs As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents tab_Contraintes As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents tab_Notes As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents flp_Entites As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents flp_Elements_Technique As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnl_Contrainte_Droite As System.Windows.Forms.Panel
    ''' <summary>
    ''' Start and end constraint dates each have their own date boxes, and each side pairs a manual
    ''' check box with a manual date box.
    ''' </summary>
    Friend WithEvents dte_Debut_Gamme_Reelle As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Contrainte_Debut_Reelle As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Contrainte_Debut_Predecesseur As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Contrainte_Debut_Marqueur As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents chk_Contrainte_Debut_Manuelle As CalreVo.Controls.VSCheckBox
    Friend WithEvents dte_Contrainte_Debut_Manuelle As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents pnl_Contrainte_Gauche As System.Windows.Forms.Panel
    Friend WithEvents dte_Contrainte_Fin_Reelle As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Contrainte_Fin_Successeurs As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents chk_Contrainte_Fin_Manuelle As CalreVo.Controls.VSCheckBox
    Friend WithEvents dte_Contrainte_Fin_Manuelle As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents dte_Fin_Gamme_Reelle As CalreVo.Controls.VSDateTimeBox
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents flp_Marqueurs As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents flp_Parametres As System.Windows.Forms.FlowLayoutPanel
    ''' <summary>
    ''' Alert text boxes are declared alongside the labels for the earliest start and latest finish
    ''' of the task and of the sequence.
    ''' </summary>
    Friend WithEvents txt_Alerte_trop_tot As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_Debut_au_plus_tot_gamme As System.Windows.Forms.Label
    Friend WithEvents lbl_Debut_au_plus_tot_tache As System.Windows.Forms.Label
    Friend WithEvents txt_Alerte_trop_tard As CalreVo.Controls.VSTextBox
    Friend WithEvents lbl_fin_au_plus_tard_gamme As System.Windows.Forms.Label
    Friend WithEvents lbl_fin_au_plus_tard_tache As System.Windows.Forms.Label
    Friend WithEvents pan_Notes As System.Windows.Forms.Panel
    Friend WithEvents tab_Alertes As CalreVo.Controls.VSCustomTabPage
    Friend WithEvents pnl_Marqueur_Droite As System.Windows.Forms.Panel
    Friend WithEvents txt_Alerte_Systeme As CalreVo.Controls.VSTextBox
    Friend WithEvents txt_Alerte_Manuelle As CalreVo.Controls.VSTextBox
    Friend WithEvents lin_Alerte As CalreVo.Controls.VSLine
    Friend WithEvents txt_Com_Alerte_Manuelle As CalreVo.Controls.VSNotePad
    Friend WithEvents pad_Memo As CalreVo.Controls.VSNotePad
    ''' <summary>
    ''' Because it is declared WithEvents, Handles clauses can bind to this navigation control's
    ''' events.
    ''' </summary>
    Friend WithEvents CtlDetailTacheNavigation1 As ctlDetailTacheNavigation

#Region "Champs"

#Region "Activité"
    ''' <summary>
    ''' An Integer field starts at 0 until it is assigned.
    ''' </summary>
    Private _intSelectionCourante As Integer
#End Region

#Region "Gestion des entités"
    ''' <summary>Contrôle de détail de la tâche</summary>
    Private WithEvents _ctlDetailTache As IDetailTacheBase
    ''' <summary>Contrôle de détail de la quantité de la tâche</summary>
    Private WithEvents _ctlDetailQuantite As IDetailTacheBase
#End Region

    ''' <summary>
    ''' Like the other Boolean flags here, it is False until set.
    ''' </summary>
    Private _blnModificationRestreinte As Boolean
#Region "En cours de développement"
    Private _blnActualiseAffichage As Boolean
#End Region
    Private _blnModificationEntite As Boolean


    ''' <summary>
    ''' Subscribers must match the DeplacementEventHandler delegate signature, and the same holds
    ''' for Deplacement_Tache_ModifieeEventHandler below.
    ''' </summary>
    Public Event Deplacement As DeplacementEventHandler
    Public Event Deplacement_Tache_Modifiee As Deplacement_Tache_ModifieeEventHandler
#End Region

End Class
