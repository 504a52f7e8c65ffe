Imports System.Globalization
Imports InitModule
Imports Xunit

''' <summary>
''' These tests cover number formatting and reading, SQL date strings and period bounds.
''' </summary>
Public Class NumberAndDateTests
    <Fact>
    Public Sub FormatsNumbersUnderVietnameseCulture()
        ' Mono's Application.CurrentCulture sets only the UI culture, so the thread's is set here.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("vi-VN")
        Application.CurrentCulture = New CultureInfo("vi-VN")
        ' The value is rounded to two decimals, with "." grouping and "," decimals.
        Assert.Equal("1.234.567,89", mFormatNumber(1234567.891, 2))
        Assert.Equal("1.234.567", mFormatNumber(1234567.891, 0))
        Assert.Equal("1.234,00", mFormatNumber(1234, 2))
        ' With no decimals argument, zero prints as "0".
        Assert.Equal("0", mFormatNumber(0))
        Assert.Equal("-123.456", mFormatNumber(-123456))
        Assert.Equal("-123.456,50", mFormatNumber(-123456.5, 2))
    End Sub

    <Fact>
    Public Sub ReadsNumbersWrittenWithTheSettingsSeparators()
        ' A leading "(" marks the number as negative.
        Assert.Equal(-1234.56, mGetNumberDouble("(1.234,56"))
        Assert.Equal(0.5, mGetNumberDouble(",5"))
        Assert.Equal(-1.5, mGetNumberDouble("-1,5"))
        Assert.Equal(1, mGetNumberDouble("1,123456"))
        ' Blank input reads as 0.
        Assert.Equal(0, mGetNumberDouble(" "))
        ' The SQL form drops the grouping and uses "." as the decimal point.
        Assert.Equal("1234.5", mGetNumBerSQL("1.234,5"))
        ' Nothing gives "0".
        Assert.Equal("0", mGetNumBerSQL(Nothing))
    End Sub

    <Fact>
    Public Sub KeepsOnlyValidDates()
        Assert.Equal("2024-02-29", mGetDateSQL("2024-02-29"))
        ' 2023 is not a leap year, so 29 February is rejected and yields an empty string.
        Assert.Equal(String.Empty, mGetDateSQL("2023-02-29"))
        Assert.Equal(String.Empty, mGetDateSQL(Nothing))
    End Sub

    <Fact>
    Public Sub GivesMonthQuarterAndYearBounds()
        Assert.Equal(New Date(2024, 2, 29), mLastDateMonth(2, 2024))
        Assert.Equal(New Date(2023, 12, 31), mLastDateMonth(12, 2023))
        Assert.Equal(New Date(2023, 4, 1), mFirstDateMonth(4, 2023))
        ' Month 5 is in quarter 2, which starts on 1 April and ends on 30 June.
        Assert.Equal(New Date(2024, 4, 1), mFirstDateQuarter(5, 2024))
        Assert.Equal(New Date(2024, 6, 30), mLastDateQuarter(5, 2024))
        Assert.Equal(New Date(2024, 12, 31), mLastDateQuarter(11, 2024))
        ' A month outside 1 to 12 gives Date.MinValue.
        Assert.Equal(Date.MinValue, mFirstDateQuarter(13, 2024))
        Assert.Equal(New Date(2024, 1, 1), mFirstDateYear(7, 2024))
        Assert.Equal(New Date(2024, 12, 31), mLastDateYear(7, 2024))
        Assert.Equal(3, mQuarterOfDate(New Date(2024, 8, 15)))
    End Sub

    <Fact>
    Public Sub ReportRangeDefaultsToTheWorkingMonth()
        ' The report range defaults to the first and last day of the current month.
        Assert.Equal(New Date(Now.Year, Now.Month, 1), mFromDateReport)
        Assert.Equal(New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(-1), mToDateReport)
    End Sub

    <Fact>
    Public Sub DefaultDateKeepsTodayInsideTheWorkingMonth()
        ' mDateWorking is shared state, so it is restored in Finally even when an assertion fails.
        Dim saved As Date = mDateWorking
        Try
            mDateWorking = New Date(2023, 2, 10)
            ' The day is capped at 28 for February 2023. For example, on the 31st the expected
            ' date is "28/02/2023".
            Assert.Equal(Math.Min(Now.Day, 28).ToString("00") & "/02/2023", mStrDefaultDate())
        Finally
            mDateWorking = saved
        End Try
    End Sub
End Class
