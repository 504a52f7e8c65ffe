Imports EntityTier

''' <summary>
''' Danh sách thông báo (bảng message_text)
''' </summary>
Public Class MessageTextBus
    ''' <summary>
    ''' Các thông báo theo mã thông báo như đã lưu
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim has As New Hashtable
        Dim dt As DataTable = GetTable("SELECT message_id, vn_text, en_text, vn_caption, en_caption FROM message_text")
        For Each dr As DataRow In dt.Rows
            has.Add(dr("message_id").ToString(), New MessageTextEntity With {.VnText = dr("vn_text").ToString(), .EnText = dr("en_text").ToString(), .VnCaption = dr("vn_caption").ToString(), .EnCaption = dr("en_caption").ToString()})
        Next
        Return has
    End Function
End Class
