''' <summary>
''' ComboBox-derived editor that a DataGridView hosts while one of its cells is edited. The grid
''' hands it the grid and the row index. The cell raises Initialise while it fills the item list, so
''' picking the stored item raises no change. Once the control is validated outside that phase, it
''' flags itself changed and marks the grid's current cell dirty. The grid reads back the chosen
''' item's Libelle as the formatted value.
''' </summary>
Public Class VsDataGridViewListeEditingControl
    Inherits VSComboBox
    Implements IDataGridViewEditingControl

#Region " Variables "

    ''' <summary>
    ''' Row of the cell being edited, written by the grid through EditingControlRowIndex.
    ''' </summary>
    Protected rowIndex As Integer               ' Ligne actuellement sélectionnée
    Protected dataGridView As System.Windows.Forms.DataGridView      ' Gestion des interfaces
    ''' <summary>
    ''' Only NotifyDataGridViewOfValueChange sets this to True; the grid reads and resets it through
    ''' EditingControlValueChanged.
    ''' </summary>
    Protected valueChanged As Boolean = False

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' While True, validation skips the base Validated event and the grid is not told of a change.
    ''' </summary>
    Public Property Initialise As Boolean = False

#End Region

#Region "Evènements"
    ''' <summary>
    ''' The dirty notice comes only after validation, not on each selection change.
    ''' </summary>
    Protected Overrides Sub OnValidated(ByVal e As System.EventArgs)
        If Not Initialise Then
            MyBase.OnValidated(e)

            '----- Mise à Jour du Datagrid
            NotifyDataGridViewOfValueChange()

        End If
    End Sub
#End Region

#Region " Methodes "

    ''' <summary>
    ''' The flag is set before NotifyCurrentCellDirty so the grid sees an edit. This requires
    ''' EditingControlDataGridView to have been assigned.
    ''' </summary>
    Private Sub NotifyDataGridViewOfValueChange()
        If Not Initialise Then
            valueChanged = True
            dataGridView.NotifyCurrentCellDirty(True)

        End If
    End Sub

#End Region

#Region " Implémentations "

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl

    End Sub

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridView
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            dataGridView = value
        End Set
    End Property

    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' With the ValueMember "Code" set by the cell, this is the selected item's Code.
            Return Me.SelectedValue
        End Get
        Set(ByVal value As Object)
            Me.SelectedValue = value
        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndex
        End Get
        Set(ByVal value As Integer)
            rowIndex = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueChanged
        End Get
        Set(ByVal value As Boolean)
            valueChanged = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey

    End Function

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.IBeam
        End Get
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        ' Late-bound member access; VB names ignore case, so this matches the items' Libelle. With
        ' no selection, an empty string is returned.
        If Not Me.SelectedItem Is Nothing Then
            Return Me.SelectedItem.libelle

        End If
        Return String.Empty

    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit


    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
        End Get
    End Property

#End Region

End Class
