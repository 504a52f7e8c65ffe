''' <summary>
''' Lưới dữ liệu của chương trình
''' </summary>
Public Class DataGridView
    Inherits System.Windows.Forms.DataGridView
End Class
