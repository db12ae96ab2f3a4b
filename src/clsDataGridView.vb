''' <summary>
''' The grid of frmFocused: a plain DataGridView.
''' </summary>
Public Class clsDataGridView
    Inherits DataGridView
End Class
