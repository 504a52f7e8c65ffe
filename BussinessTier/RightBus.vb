Imports EntityTier
Imports Npgsql

''' <summary>
''' Các quyền theo giá trị quyền (bảng rights)
''' </summary>
Public Class RightBus
    ''' <summary>
    ''' Quyền thêm, sửa, xóa, in của giá trị; giá trị không có trong bảng thì không có quyền nào
    ''' </summary>
    Public Shared Function getItemRightByValue(ByVal value As Integer?) As RightEntity
        Dim ent As New RightEntity
        If Not value.HasValue Then
            Return ent
        End If
        Dim dt As DataTable = GetTable("SELECT is_add, is_edit, is_delete, is_print FROM rights WHERE right_value = @right_value", New NpgsqlParameter("right_value", value.Value))
        If dt.Rows.Count > 0 Then
            ent.isAdd = CBool(dt.Rows(0)("is_add"))
            ent.isEdit = CBool(dt.Rows(0)("is_edit"))
            ent.isDelete = CBool(dt.Rows(0)("is_delete"))
            ent.isPrint = CBool(dt.Rows(0)("is_print"))
        End If
        Return ent
    End Function
End Class
