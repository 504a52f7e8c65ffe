''' <summary>
''' Quyền của user trên một chức năng; rightValue là Nothing khi user không có quyền nào
''' </summary>
Public Class AuthoritiesEntity
    Public Property rightValue As Integer?
End Class
