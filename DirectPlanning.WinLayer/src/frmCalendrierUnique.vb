<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCalendrierUnique
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws, so the window handle and child controls are still released.
        Try
            ' Components are released only on an explicit Dispose call, when disposing is True,
            ' and only if the container exists; it is Nothing when no designer component was
            ' added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

#Region "Variables"
    ''' <summary>
    ''' Variables Propres à f_Calendrier Unique
    ''' </summary>
    Private _oBag As claBag
    Private _oPlanning As AppLayer.ClaAppPlanning
    Private _oCtrlCalendriers As claControleurCalendriers

    Private _blnAfficheDetail As Boolean
    Private _blnEchelleDeTemps As Boolean

    ''' <summary>
    ''' Gestion de l'année Calendrier
    ''' </summary>
    Private _oAnneeCourante As Integer

    ''' <summary>
    ''' MultiSelection de semaines et de machines
    ''' </summary>
    Private _frmSelectionSemaine As frmSelectionSemaine
    Private _frmSelectionMachine As frmSelectionMachine

    ''' <summary>
    ''' Pour gérer le couper et le coller
    ''' </summary>
    Private _sDetailSemaineCourante As sDetailSemaineUnique
    Private _OptionsCopieCourante As sOptionsCopie

    Private _intCurrentColumnLocation As Integer
    Private _intCurrentRowLocation As Integer

    Private _blnActionEncours As Boolean

    Private _blnActualisePlanning As Boolean

    ''' <summary>
    ''' Gestion de l'impression
    ''' </summary>
    Private _WinPrint As claWinPrint
    Private _intRowVisu As Integer
    Private _intRowToDay As Integer

#End Region
End Class
