''' <summary>
''' Icon của control: Icon1, Icon2 là Nothing khi file không tồn tại
''' </summary>
Public Class ImageIconEntity
    Public Property Name As String
    Public Property Icon1 As Icon
    Public Property Icon2 As Icon

    Public Sub New(ByVal name As String, ByVal icon1 As Icon, ByVal icon2 As Icon)
        Me.Name = name
        Me.Icon1 = icon1
        Me.Icon2 = icon2
    End Sub
End Class
