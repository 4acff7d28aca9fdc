Partial Public Class VB6MSFlexGrid

    Private WithEvents _dataGridView As System.Windows.Forms.DataGridView
End Class
