''' <summary>
''' Sản phẩm: CostingMethod là phương pháp tính giá vốn (1 = bình quân năm)
''' </summary>
Public Class ProductEntity
    Public Property CostingMethod As Integer
End Class
