' Declares the designer side of a Windows form. A Dispose override releases the component
' container before the base form's cleanup. The controls, the application-layer objects whose
' events the form can handle, and the private state fields for load status, modification rights, a
' reference quantity and four technical element codes are all declared here.
Imports DirectPlanning.AppLayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMachinesCompatibles
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's disposal run even if disposing the components throws.
        Try
            ' The container is released only on explicit disposal, not during finalization, and
            ' only when it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txt_Unite_Oeuvre As CalreVo.Controls.VsCodeLibellePicker
    Friend WithEvents pnl_Interne_Top_Operation As System.Windows.Forms.Panel
    Friend WithEvents lbl_Ressource As System.Windows.Forms.Label

    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive events raised by these objects.
    ''' </summary>
    Private WithEvents _oclaActivite As claAppGestionActivite
    Private WithEvents _oclaActiviteRessource As claAppGestionActiviteRessource
    Private WithEvents _oclaRessource As claAppGestionRessource

#Region "Déclaration des variables"
    Private _blnFormulaireCharger As Boolean
    Private _blnDroitModification As Boolean
    Private _intQuantite_Reference As Integer

    Private _strCodeElementTechnique_Passage_1 As String
    Private _strCodeElementTechnique_Passage_2 As String
    Private _strCodeElementTechnique_Reglage_1 As String
    Private _strCodeElementTechnique_Reglage_2 As String
#End Region

End Class
