Imports EntityTier
Imports Npgsql

''' <summary>
''' Sản phẩm (bảng product)
''' </summary>
Public Class ProductBus
    ''' <summary>
    ''' Sản phẩm theo mã; Nothing khi không có
    ''' </summary>
    Public Shared Function GetItemByKey(ByVal productID As String) As ProductEntity
        Dim dt As DataTable = GetTable("SELECT costing_method FROM product WHERE product_id = @product_id", New NpgsqlParameter("product_id", productID))
        If dt.Rows.Count = 0 Then
            Return Nothing
        End If
        Return New ProductEntity With {.CostingMethod = CInt(dt.Rows(0)("costing_method"))}
    End Function
End Class
