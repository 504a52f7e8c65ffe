''' <summary>
''' Một dòng Control Text: tiêu đề VN/EN của control và tên file icon (thư mục image\)
''' </summary>
Public Class ControlTextEntity
    Public Property Name As String
    Public Property VnText As String
    Public Property EnText As String
    Public Property File1 As String
    Public Property File2 As String
End Class
