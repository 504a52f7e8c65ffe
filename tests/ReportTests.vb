Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports CrystalDecisions.CrystalReports.Engine
Imports InitModule
Imports Xunit

''' <summary>
''' The tests drive module-level state in InitModule (mDatePrint, mFrmWaiting, mTable_CompanyInfo,
''' the thread culture) and the database directly, so a value one test sets can still be there when
''' the next test runs.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' The export helpers are expected to write into this folder. Tests delete files here first, so
    ''' an existence check proves the current run wrote them.
    ''' </summary>
    Private ReadOnly mReports As String = Path.Combine(Application.StartupPath, "Reports")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so control_text is emptied and mInitHasIcon is
    ''' rerun before every test.
    ''' </summary>
    Public Sub New()
        Db.Exec("DELETE FROM control_text")
        mInitHasIcon()
    End Sub

    <Fact>
    Public Sub GivesCompanyInformationWithTheReportDates()
        Db.Exec("DELETE FROM company_info")
        Db.Exec("INSERT INTO company_info VALUES (@p0, @p1, @p2)", "Công ty A", "Hà Nội", "0301234562")
        mDatePrint = New Date(2024, 3, 31)
        Dim dt As DataTable = mInitTable_CompanyInfo(New Date(2024, 3, 1))
        ' The returned table must be the very object held in mTable_CompanyInfo, not a copy.
        Assert.Same(dt, mTable_CompanyInfo)
        Assert.Equal("Công ty A", dt.Rows(0)("CompanyName"))
        Assert.Equal("0301234562", dt.Rows(0)("TaxCode"))
        ' PrintDate comes from mDatePrint set above and FromDate from the argument, while ToDate
        ' is expected to be today's date whatever was passed.
        Assert.Equal(New Date(2024, 3, 31), dt.Rows(0)("PrintDate"))
        Assert.Equal(New Date(2024, 3, 1), dt.Rows(0)("FromDate"))
        Assert.Equal(Now.Date, dt.Rows(0)("ToDate"))
        ' The print-date variant swaps roles: the argument lands in PrintDate and FromDate becomes
        ' today.
        Dim byPrint As DataTable = mGetTableCompanyInfoByPrintDate(New Date(2024, 4, 2))
        Assert.Equal(New Date(2024, 4, 2), byPrint.Rows(0)("PrintDate"))
        Assert.Equal(Now.Date, byPrint.Rows(0)("FromDate"))
    End Sub

    <Fact>
    Public Sub ExportsReportToExcelAndHidesTheWaitingForm()
        File.Delete(Path.Combine(mReports, "Report.xls"))
        mFrmWaiting = New Form
        mFrmWaiting.Show()
        ' Under Mono, opening the file afterwards fails and mShowReportViewer shows that in a box.
        Using box As New ModalWatcher
            mShowReportViewer(New ReportDocument, "excel")
        End Using
        Assert.True(File.Exists(Path.Combine(mReports, "Report.xls")))
        Assert.False(mFrmWaiting.Visible)
        Using viewer As New Form
            ' With "screen" and a viewer form given, the viewer is expected to be shown. Using
            ' disposes it afterwards.
            mShowReportViewer(New ReportDocument, "screen", viewer)
            Assert.True(viewer.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExportsDataTableToExcelFile()
        ' Mono's Application.CurrentCulture sets only the UI culture; the thread's must be writable.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("vi-VN")
        ' Earlier exports are removed because Single below throws unless exactly one Report_*.xls
        ' exists.
        For Each old As String In Directory.GetFiles(mReports, "Report_*.xls")
            File.Delete(old)
        Next
        Dim dt As New DataTable
        dt.Columns.Add("Code")
        dt.Columns.Add("Name")
        dt.Columns.Add("Amount", GetType(Double))
        dt.Rows.Add("A01", "Bút", 1.5)
        dt.Rows.Add("A02", "Giấy", 20)
        Try
            mExportDataTableToExcel(dt)
        Catch ex As ComponentModel.Win32Exception
            ' Mono cannot open the written file with the desktop's program.
        End Try
        Dim written As String = Directory.GetFiles(mReports, "Report_*.xls").Single()
        ' Rows are expected to be tab-separated with no header line. 1.5 keeps a point although
        ' the vi-VN decimal separator is a comma, and 20 is written without decimals.
        Assert.Equal({"A01" & vbTab & "Bút" & vbTab & "1.5", "A02" & vbTab & "Giấy" & vbTab & "20"}, File.ReadAllLines(written))
    End Sub

    <Fact>
    Public Sub SwitchesNumberSeparatorsForExcelAndBack()
        ' vi-VN starts with a comma decimal and point grouping, so mSetSystemInfo_E swaps them and
        ' mSetSystemInfo_V must swap them back and leave the dd/MM/yyyy date pattern.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("vi-VN")
        mSetSystemInfo_E()
        Assert.Equal(".", NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
        Assert.Equal(",", NumberFormatInfo.CurrentInfo.NumberGroupSeparator)
        mSetSystemInfo_V()
        Assert.Equal(",", NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
        Assert.Equal(".", NumberFormatInfo.CurrentInfo.NumberGroupSeparator)
        Assert.Equal("dd/MM/yyyy", DateTimeFormatInfo.CurrentInfo.ShortDatePattern)
    End Sub
End Class
