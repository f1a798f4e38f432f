''' <summary>
''' Liste des contrôles CalreVo ; ses appelants n'en utilisent que les membres de ListBox.
''' </summary>
Public Class VSListBox
    Inherits System.Windows.Forms.ListBox

End Class
