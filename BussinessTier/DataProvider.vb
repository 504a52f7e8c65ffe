Imports System.Configuration
Imports Npgsql

''' <summary>
''' Truy vấn PostgreSQL qua chuỗi kết nối "ConnectionString" trong file .config của chương trình
''' </summary>
Friend Module DataProvider
    Friend Function GetTable(ByVal sql As String, ByVal ParamArray params() As NpgsqlParameter) As DataTable
        Dim dt As New DataTable
        Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
            Using cmd As New NpgsqlCommand(sql, con)
                cmd.Parameters.AddRange(params)
                Using da As New NpgsqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        End Using
        Return dt
    End Function
End Module
