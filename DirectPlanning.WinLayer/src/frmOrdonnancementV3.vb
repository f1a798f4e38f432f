' Holds, for a partial Windows Forms class marked as designer-generated, the form's control fields
' and private state fields, together with the Dispose override that releases the designer's
' component container.
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports CalreVo.Component
Imports obvalio.vsordo3

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOrdonnancementV3
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base Form disposal runs even if releasing the component container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing True), not
            ' during finalization, and only when the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents rdb_contribution As System.Windows.Forms.RadioButton
    Friend WithEvents chk_uniforme As System.Windows.Forms.CheckBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents VsLine1 As CalreVo.Controls.VSLine
    Friend WithEvents chk_affNumero As System.Windows.Forms.CheckBox
    Friend WithEvents CONFIGORDOV3TSBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents chk_affectation As System.Windows.Forms.CheckBox
    Friend WithEvents btn_configuration As System.Windows.Forms.Button
    Friend WithEvents lbl_titreQualite As System.Windows.Forms.Label
    Friend WithEvents pan_graphique As System.Windows.Forms.Panel
    Friend WithEvents lbl_chk_Cmax As System.Windows.Forms.Label
    Friend WithEvents lbl_chk_TSETi As System.Windows.Forms.Label
    Friend WithEvents lbl_chk_TSEUi As System.Windows.Forms.Label
    Friend WithEvents lbl_chk_Lmax As System.Windows.Forms.Label
    Friend WithEvents numsol_expert As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents exp_Solution As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents exp_EUi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents exp_ETi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents exp_Lmax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents exp_Cmax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btn_RAZ_Configuration As System.Windows.Forms.Button
    Friend WithEvents numsol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qual_Solution As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents qual_Qualite As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents chk_analyseCmax As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' References to collaborating objects; each stays Nothing until assigned.
    ''' </summary>
    Private _oLocal As ClaLocalisation
    Private _oBag As claBag
    Private _oPlanning As ClaAppPlanning
    Private _oMain As frmMain

    ''' <summary>
    ''' Integer fields default to 0 until assigned.
    ''' </summary>
    Private indexOfItemUnderMouseToDrag As Integer
    Private indexOfItemUnderMouseToDrop As Integer
    Private _index_item_date_fin As Integer
    ''' <summary>
    ''' Typed Object, so it can hold Nothing or a value of any type; a cast is needed before
    ''' type-specific use.
    ''' </summary>
    Private _numeroSolutionEnCours As Object

    ''' <summary>
    ''' Public, so code outside this form can read or replace it directly.
    ''' </summary>
    Public _frmReduit As frmOrdonnancementReduit

    ''' <summary>
    ''' Shared, so one value serves every instance of the form; it is Nothing until set.
    ''' </summary>
    Private Shared s_DefInstance As frmOrdonnancementV3


    Private _oChart As CtlChart


    ''' <summary>
    ''' Arrays are Nothing until allocated, so indexing them first raises NullReferenceException.
    ''' </summary>
    Private _ordreSolution() As Integer
    Private _qualite() As Double
    Private _param As obvalio.vsordo3.cla_interface
    Private _frmBP As frmOrdonnancementBPv3
    ''' <summary>
    ''' Holds a Thread reference only; declaring it starts no thread.
    ''' </summary>
    Private _threadPrincipal As System.Threading.Thread
    Private _oOrdo As claAppOrdonnancement
    Private _frmConfigExpert As frmOrdonnancementExpert

End Class
