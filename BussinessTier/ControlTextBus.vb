Imports EntityTier

''' <summary>
''' Danh sách Control Text (bảng control_text)
''' </summary>
Public Class ControlTextBus
    ''' <summary>
    ''' Các dòng theo tên viết hoa; dòng đầu tiên của một tên được giữ
    ''' </summary>
    Public Shared Function GetListHash() As Hashtable
        Dim has As New Hashtable
        For Each ent As ControlTextEntity In GetListArr()
            If Not has.ContainsKey(ent.Name.ToUpper()) Then
                has.Add(ent.Name.ToUpper(), ent)
            End If
        Next
        Return has
    End Function

    ''' <summary>
    ''' Các dòng theo thứ tự tên
    ''' </summary>
    Public Shared Function GetListArr() As ArrayList
        Dim arr As New ArrayList
        Dim dt As DataTable = GetTable("SELECT name, vn_text, en_text, file1, file2 FROM control_text ORDER BY name")
        For Each dr As DataRow In dt.Rows
            arr.Add(New ControlTextEntity With {.Name = dr("name").ToString(), .VnText = dr("vn_text").ToString(), .EnText = dr("en_text").ToString(), .File1 = dr("file1").ToString(), .File2 = dr("file2").ToString()})
        Next
        Return arr
    End Function
End Class
