''' <summary>
''' Các quyền ứng với một giá trị quyền
''' </summary>
Public Class RightEntity
    Public Property isAdd As Boolean
    Public Property isEdit As Boolean
    Public Property isDelete As Boolean
    Public Property isPrint As Boolean
End Class
