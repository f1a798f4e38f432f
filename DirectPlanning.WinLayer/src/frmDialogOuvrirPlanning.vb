' Implements a dialog where the user enters a SQL Server host and instance, looks up that
' instance's databases and picks one to open. Editing the server box disables the database list.
' Clicking the box's right button runs f_GetListeTables, which queries the instance and binds the
' results to the combo. After the dialog returns OK, the caller reads Serveur, Instance and Base.
' Formulaire_Configurer is the only code that sets the localized labels and the default server
' text, so it is called before the dialog is shown.
Imports DirectPlanning.BusinessLayer
Imports CalreVo.Dictionaries
Imports CalreVo.Data
Imports DirectPlanning.DPAppData

Public Class frmDialogOuvrirPlanning

    ''' <summary>
    ''' Supplies localized strings through Local.GetText, with a resource id, a key and a fallback
    ''' text.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Stays Nothing until a lookup runs with a non-empty server name; Base indexes into it by
    ''' combo position.
    ''' </summary>
    Private _olstBases As claCollectionBasesSQLSERVER
    Private _frmParent As Form

    Public Sub New(ByVal p_Bag As claBag)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()
        _oBag = p_Bag
        Me.Cursor = Cursors.WaitCursor

        Me.Cursor = Cursors.Default
    End Sub


#Region "Méthodes et propriétés de la dll"
    Public ReadOnly Property Serveur() As String
        Get
            txt_Serveur.Validate()
            Dim oValue As String = String.Empty
            ' Splitting "localhost\SQLEXPRESS_VSW" gives "localhost"; text without a backslash is
            ' returned whole, and empty text yields an empty string.
            Dim aValue() As String = txt_Serveur.BoxText.Split("\"c)
            If aValue.Length > 0 Then
                oValue = aValue(0)
            End If
            Return oValue
        End Get
    End Property
    Public ReadOnly Property Instance() As String
        Get
            txt_Serveur.Validate()
            ' The instance typed after the backslash is returned; without one, this fixed name is
            ' returned.
            Dim oValue As String = "SQLExpress2008_DP2"
            Dim aValue() As String = txt_Serveur.BoxText.Split("\"c)
            If aValue.Length > 1 AndAlso aValue(1) <> String.Empty Then
                oValue = aValue(1)
            End If
            Return oValue
        End Get
    End Property

    Public ReadOnly Property Base() As String
        Get
            Dim oValue As String
            ' Relies on the combo being bound to this same ListeBases list, so that combo
            ' positions match list positions.
            If cbo_ListeBases.SelectedIndex <> -1 Then
                oValue = _olstBases.ListeBases.Item(cbo_ListeBases.SelectedIndex).Nom_Base
            Else
                oValue = ""
            End If
            Return oValue
        End Get
    End Property

    Public Sub Formulaire_Configurer()
        Formulaire_Localiser()
        txt_Serveur.BoxText = "localhost\SQLEXPRESS_VSW"
    End Sub


    Private Sub Formulaire_Localiser()
        txt_Serveur.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2841", "Nom du serveur")
        cbo_ListeBases.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2016", "Liste des bases")
    End Sub


    Private Sub f_GetListeTables()

        Dim oInstance As claInstanceSQLSERVER = New claInstanceSQLSERVER
        oInstance.NomServeur = Me.Serveur
        oInstance.NomInstance = Me.Instance

        Me.Cursor = Cursors.WaitCursor


        ' Instance falls back to a fixed name and so is never empty, which leaves the server name
        ' as the deciding test.
        If Serveur <> String.Empty And Instance <> String.Empty Then

            _olstBases = New claCollectionBasesSQLSERVER(oInstance, "directplanning")

            ' An empty result is reported as a search error and the combo is cleared, whatever
            ' caused it.
            If _olstBases.ListeBases.Count > 0 Then
                ' Re-enables the combo that the last edit of the server text disabled.
                cbo_ListeBases.Enabled = True
                cbo_ListeBases.DataSource = _olstBases.ListeBases
                cbo_ListeBases.DisplayMember = "Nom_Base"
                cbo_ListeBases.ValueMember = "Id"


            Else
                cbo_ListeBases.DataSource = Nothing
                MsgBox(_oBag.Local.GetText(My.Resources.ID_RES, "_#2017", "Une erreur est survenue lors de la recherche des bases de données. " + System.Environment.NewLine + _
                        "Veuillez contrôler le nom du serveur."), MsgBoxStyle.Exclamation, _oBag.Local.GetText(My.Resources.ID_RES, "_#2018", "Erreur de connexion au serveur"))
            End If
        Else
            ' With no server name the list is cleared without any message.
            cbo_ListeBases.DataSource = Nothing
        End If

        Me.Cursor = Cursors.Default


    End Sub
#End Region

#Region "Evènements du formulaire"
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Assigning DialogResult closes the form when it is shown modally.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub txt_Serveur_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Serveur.RightButtonClick
        f_GetListeTables()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub txt_Serveur_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Serveur.TextChanged
        ' Stops the user from choosing in a list built for an earlier server name until a new
        ' lookup runs.
        cbo_ListeBases.Enabled = False
    End Sub

    Private Sub frmDialogOuvrirPlanning_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Me.Owner IsNot Nothing Then Me.Owner.Refresh()
    End Sub
#End Region


End Class
