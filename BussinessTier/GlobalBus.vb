Imports Npgsql

''' <summary>
''' Các phép tính chung trên chứng từ
''' </summary>
Public Class GlobalBus
    ''' <summary>
    ''' Giá bình quân năm: tổng tiền chia tổng số lượng nhập kho (bảng receipt) của sản phẩm vào kho
    ''' từ ngày 1/1 của năm đến ngày dat; 0 khi không có phiếu nhập
    ''' </summary>
    Public Shared Function getAvgPriceByTime(ByVal storeID As String, ByVal productID As String, ByVal dat As Date) As Double
        Dim dt As DataTable = GetTable("SELECT COALESCE(SUM(amount), 0) AS amount, COALESCE(SUM(quantity), 0) AS quantity FROM receipt " &
                                       "WHERE store_id = @store_id AND product_id = @product_id AND receipt_date BETWEEN CAST(@from_date AS date) AND CAST(@to_date AS date)",
                                       New NpgsqlParameter("store_id", storeID), New NpgsqlParameter("product_id", productID),
                                       New NpgsqlParameter("from_date", New Date(dat.Year, 1, 1)), New NpgsqlParameter("to_date", dat))
        Dim quantity As Double = CDbl(dt.Rows(0)("quantity"))
        If quantity = 0 Then
            Return 0
        End If
        Return CDbl(dt.Rows(0)("amount")) / quantity
    End Function
End Class
