' Declares the controls and private fields of a detail form derived from frmAdvDetailRoot, and
' releases its designer component container when the form is disposed.
Imports CalreVo
Imports CalreVo.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDetailSemaineType
    Inherits DirectPlanning.WinLayer.frmAdvDetailRoot

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, so managed components are released
        ' then; the Nothing check covers a form with no designer components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs last, so the inherited form still frees its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind through Handles clauses, and assigning a new control moves
    ''' those bindings to it.
    ''' </summary>
    Friend WithEvents chk_HoraireX4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX5 As System.Windows.Forms.CheckBox
    Friend WithEvents chk_HoraireX6 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Title labels come in JourType and Horaire pairs numbered 0 to 6.
    ''' </summary>
    Friend WithEvents lbl_Titre_JourType_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_0 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_3 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_JourType_6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Titre_Horaire_6 As System.Windows.Forms.Label
    Friend WithEvents txt_Libelle As CalreVo.Controls.VSTextBox

    Private _intCategorie As Integer

    Private _blnCheckEnCours As Boolean

End Class
