Option Explicit On

Public Class frmDialogBaseSupprimer

#Region "Variables privées"
	Private _Btn_OK_clic As Boolean = False					' Flag de capture du clic sur OK
	Private _oBag As claBag
	Private _oLocal As CalreVo.Kernel.ClaLocalisation		' Objet de localisation
#End Region

#Region "Constructeurs"
	Public Sub New()
		' Cet appel est requis par le Concepteur Windows Form.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call
		Formulaire_Initialiser()	' Initialisation des controles particuliers
	End Sub
	Public Sub New(ByVal p_oBag As claBag)
		' Cet appel est requis par le Concepteur Windows Form.
		_oBag = p_oBag
		_oLocal = p_oBag.Local
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call
		Formulaire_Initialiser()	' Initialisation des controles particuliers
		Formulaire_Localiser()		' Localisation du formulaire
	End Sub
#End Region

#Region "Overridable methods"
	''' <summary>
	''' Escape reaches the form even when a button has focus, because KeyPreview is on.
	''' </summary>
	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
		If (e.KeyCode = Windows.Forms.Keys.Escape) Then
			Close()
		End If
	End Sub
	''' <summary>
	''' Every way out (Escape, Annuler, the close box) ends here; only the destroy button sets the
	''' flag, so anything else returns Cancel.
	''' </summary>
	Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
		If (_Btn_OK_clic) Then
			DialogResult = Windows.Forms.DialogResult.OK
		Else
			DialogResult = Windows.Forms.DialogResult.Cancel
		End If
	End Sub
#End Region

#Region "Initialisation et localisation du formulaire"
	Private Sub Formulaire_Initialiser()
	End Sub
	Private Sub Formulaire_Localiser()
		With _oLocal
			lbl_Msg.Text = .GetText(My.Resources.ID_RES, "_#2698", "Suppression de la base (et de toutes ses données)") & " :"
			btn_DropBase.Text = .GetText(My.Resources.ID_RES, "_#2699", "Détruire la base locale")
			btn_Annuler.Text = .GetText(My.Resources.ID_RES, "_#0681", "Annuler")
		End With
	End Sub
	''' <summary>
	''' Requires the claBag constructor; otherwise _oLocal is Nothing and localisation fails.
	''' </summary>
	Public Sub Formulaire_Configurer(ByVal p_Nom_Base As String)
		Formulaire_Localiser()
		Me.Text = ""
		Me.lbl_NomBase.Text = p_Nom_Base
		' Enter then presses Annuler, not the destroy button.
		Me.ActiveControl = Me.btn_Annuler
	End Sub
#End Region

	Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_DropBase.Click
		_Btn_OK_clic = True
		Me.Close()
	End Sub
	Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
		Me.Close()
	End Sub
End Class
