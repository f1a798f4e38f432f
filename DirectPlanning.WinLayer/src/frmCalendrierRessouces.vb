' Part of a Windows form that disposes the form's component container and declares private state
' fields. The fields hold application objects, selection sub-forms, copy options, a grid position
' and several flags, all available to the form's other partial parts.
Imports DirectPlanning.AppLayer.ClaAppPlanning
Imports DirectPlanning.WinLayer.ClaCalendrierGrid
Imports CalreVo.WindowsApplication.modErrorHandler
Imports DirectPlanning.WinLayer.claControleurCalendriers

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCalendrierRessouces
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if disposing the
        ' component container throws.
        Try
            ' The container is released only on an explicit Dispose call, not during finalization,
            ' and is skipped when it was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Private _oBag As claBag
    Private _oPlanning As DirectPlanning.AppLayer.ClaAppPlanning
    Private _oCtrlCalendriers As claControleurCalendriers

    Private _blnAfficheDetail As Boolean
    Private _blnEchelleDeTemps As Boolean
    Private _oAnneeCourante As Integer
    Private _frmSelectionSemaine As frmSelectionSemaine
    Private _frmSelectionMachine As frmSelectionMachine
    Private _sDetailSemaineCourante As sDetailSemaine

    Private _OptionsCopieCourante As sOptionsCopie

    Private _intCurrentColumnLocation As Integer
    Private _intCurrentRowLocation As Integer

    Private _blnActionEncours As Boolean

    Private _blnActualisePlanning As Boolean

    Private _WinPrint As claWinPrint

    Private _intRowToDay As Integer

    Private _blnSuspendu As Boolean

End Class
