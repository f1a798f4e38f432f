' Shows a compact grid of scheduling solutions that stays linked to a main scheduling form.
' Picking a row in the grid selects that same solution in six grids of the main form, and a
' double-click asks the main form to display it. The restore button makes the main form visible
' again. Any other close hides it. On both paths the main form's reference to this form is
' cleared.
Public Partial Class frmOrdonnancementReduit
    Private v_numeroSolutionEnCours As Integer
    Public Property numeroSolutionEnCours()
        Get
            Return v_numeroSolutionEnCours
        End Get
        Set(ByVal value)
            v_numeroSolutionEnCours = value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned through frmOrdonnancement before any grid event, restore click or close,
    ''' since every handler uses it.
    ''' </summary>
    Private v_frmV3 As frmOrdonnancementV3
    Public WriteOnly Property frmOrdonnancement()
        Set(ByVal value)
            v_frmV3 = value
        End Set
    End Property

    ''' <summary>
    ''' Untyped pass-through to the grid's DataSource, so the caller decides what is bound.
    ''' </summary>
    Public Property tableDonnees()
        Get
            Return Me.gri_qualite.DataSource
        End Get
        Set(ByVal value)
            Me.gri_qualite.DataSource = value
        End Set
    End Property

    Public ReadOnly Property table() As DataGridView
        Get
            Return Me.gri_qualite
        End Get
    End Property

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Grouper_Controles()
        Formulaire_Localiser()
    End Sub


    Private Sub Formulaire_Grouper_Controles()

    End Sub

    Private Sub Formulaire_Localiser()

    End Sub

    Public Function Formulaire_Configurer() As Boolean
        Return True
    End Function

    Private Sub gri_qualite_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gri_qualite.CellDoubleClick
        v_frmV3.Action_AfficherSolutionSelectionnee()
    End Sub

    Private Sub gri_qualite_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gri_qualite.SelectionChanged
        If (Me.gri_qualite.SelectedRows.Count > 0) Then
            ' The first cell of the first selected row holds the solution number.
            Dim index As Integer = CInt(Me.gri_qualite.SelectedRows.Item(0).Cells(0).Value)
            ' The same number is pushed to each result grid so that all views point at one
            ' solution.
            v_frmV3.selectionnerSolution(index, v_frmV3.gri_qualite)
            v_frmV3.selectionnerSolution(index, v_frmV3.gri_resultatCmax)
            v_frmV3.selectionnerSolution(index, v_frmV3.gri_resultatLmax)
            v_frmV3.selectionnerSolution(index, v_frmV3.gri_resultatETi)
            v_frmV3.selectionnerSolution(index, v_frmV3.gri_resultatEUi)
            v_frmV3.selectionnerSolution(index, v_frmV3.gri_Resultats)
        End If
    End Sub

    Private Sub btn_restore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_restore.Click
        v_frmV3.Visible = True
        v_frmV3._frmReduit = Nothing
        ' Set before Close so the FormClosing handler exits early and leaves the main form
        ' visible.
        _blnAgrandit = True
        Me.Close()

    End Sub

    Private _blnAgrandit As Boolean = False
    Private Sub frmOrdonnancementReduit_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _blnAgrandit Then Exit Sub
        ' Reached on any close other than restore, so the main form is hidden too.
        v_frmV3.Visible = False
        v_frmV3._frmReduit = Nothing
    End Sub
End Class
