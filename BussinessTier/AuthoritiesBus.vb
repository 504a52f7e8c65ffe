Imports EntityTier
Imports Npgsql

''' <summary>
''' Quyền của user trên chức năng (bảng authorities)
''' </summary>
Public Class AuthoritiesBus
    ''' <summary>
    ''' Giá trị quyền của user trên chức năng; không có dòng thì rightValue là Nothing
    ''' </summary>
    Public Shared Function getItemByKey(ByVal userID As String, ByVal itemID As String) As AuthoritiesEntity
        Dim ent As New AuthoritiesEntity
        Dim dt As DataTable = GetTable("SELECT right_value FROM authorities WHERE user_id = @user_id AND item_id = @item_id", New NpgsqlParameter("user_id", userID), New NpgsqlParameter("item_id", itemID))
        If dt.Rows.Count > 0 Then
            ent.rightValue = CInt(dt.Rows(0)("right_value"))
        End If
        Return ent
    End Function
End Class
