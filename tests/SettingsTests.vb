Imports System.Globalization
Imports System.IO
Imports InitModule
Imports Xunit

Public Class SettingsTests
    <Fact>
    Public Sub ReadsTheShippedSettingsFile()
        ' The titles are cleared first, so the assertions prove mInitConfig set them from
        ' Config/VELRIVIA.xml.
        mStrTitleFormVN = Nothing
        mStrTitleFormEN = Nothing
        mInitConfig()
        Assert.Equal("PHẦN MỀM QUẢN LÝ DOANH NGHIỆP (VELRIVIA)", mStrTitleFormVN)
        Assert.Equal("DOANH NGHIEP SOFTWARE (VELRIVIA SOFTWARE)", mStrTitleFormEN)
        Assert.Equal(",", mChrDecimal)
        Assert.Equal(".", mChrDigitGroup)
        Assert.Equal(2, mIntDigitDecimal)
        Assert.Equal(2009, mIntStartYearReport)
        ' The culture named in the settings is expected to become the application's current
        ' culture.
        Assert.Equal("vi-VN", Application.CurrentCulture.Name)
    End Sub

    <Fact>
    Public Sub MissingFileShowsItsMessageAndKeepsTheDefaults()
        Dim path As String = Application.StartupPath & "/Config/VELRIVIA.xml"
        ' The file is moved aside and restored in Finally, so later tests still find it even when
        ' an assertion fails.
        File.Move(path, path & ".away")
        Try
            ' This is a sentinel value: a missing file must leave earlier settings untouched.
            mStrTitleFormVN = "kept"
            Using box As New ModalWatcher
                mInitConfig()
                Assert.Equal("File [VELRIVIA.xml] không tồn tại.", box.BoxText)
            End Using
            Assert.Equal("kept", mStrTitleFormVN)
            Assert.Equal(",", mChrDecimal)
        Finally
            File.Move(path & ".away", path)
        End Try
    End Sub
End Class
