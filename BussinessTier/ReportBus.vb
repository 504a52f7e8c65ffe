Imports Npgsql

''' <summary>
''' Dữ liệu cho báo cáo
''' </summary>
Public Class ReportBus
    ''' <summary>
    ''' Thông tin công ty (bảng company_info) cho tiêu đề báo cáo, kèm ngày in, từ ngày, đến ngày
    ''' </summary>
    Public Shared Function TableRpt_CompanyInfo(ByVal printDate As Date, ByVal fromDate As Date, ByVal toDate As Date) As DataTable
        Return GetTable("SELECT company_name AS ""CompanyName"", address AS ""Address"", tax_code AS ""TaxCode"", " &
                        "CAST(@print_date AS date) AS ""PrintDate"", CAST(@from_date AS date) AS ""FromDate"", CAST(@to_date AS date) AS ""ToDate"" FROM company_info",
                        New NpgsqlParameter("print_date", printDate), New NpgsqlParameter("from_date", fromDate), New NpgsqlParameter("to_date", toDate))
    End Function
End Class
