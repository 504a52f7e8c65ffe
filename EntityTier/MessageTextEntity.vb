''' <summary>
''' Một thông báo: nội dung và tiêu đề VN/EN
''' </summary>
Public Class MessageTextEntity
    Public Property VnText As String
    Public Property EnText As String
    Public Property VnCaption As String
    Public Property EnCaption As String
End Class
