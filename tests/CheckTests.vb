Imports InitModule
Imports Xunit

''' <summary>
''' These tests check tax codes, voucher numbers and new IDs.
''' </summary>
Public Class CheckTests
    <Fact>
    Public Sub ChecksTaxCodes()
        Assert.True(mCheckTaxCode("0301234562"))
        ' Spaces around the code are ignored. The 13-digit form, which is the 10 digits plus three
        ' more, also passes.
        Assert.True(mCheckTaxCode(" 0301234562001 "))
        ' This code is the same as the valid one except for the last digit, so the check digit
        ' fails.
        Assert.False(mCheckTaxCode("0301234563"))
        Assert.False(mCheckTaxCode(""))
        Assert.False(mCheckTaxCode("03012345AB"))
        ' Nine digits is too short.
        Assert.False(mCheckTaxCode("030123456"))
        ' 1,0,0,0,0,0,0,0,8 weigh 31 + 24 = 55, divisible by 11: no tenth digit can pass.
        For digit As Integer = 0 To 9
            Assert.False(mCheckTaxCode("100000008" & digit))
        Next
    End Sub

    <Fact>
    Public Sub NothingAsTaxCodeShowsTheErrorAndFails()
        ' ModalWatcher catches the message box that a Nothing code raises.
        Using box As New ModalWatcher
            Assert.False(mCheckTaxCode(Nothing))
            Assert.Equal("Cảnh báo lỗi", box.Shown.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChecksVoucherNumbers()
        Assert.True(mCheckNumberVoucher("0042-A"))
        ' A leading "(" is accepted before the digits.
        Assert.True(mCheckNumberVoucher("(0042"))
        Assert.False(mCheckNumberVoucher("AB1234"))
        Assert.False(mCheckNumberVoucher("(123"))
    End Sub

    <Fact>
    Public Sub NewIDsCarryTimeIndexAndRandomSuffix()
        ' The ID is 20 characters. It starts with today's date, has "K000" at positions 14 to 17,
        ' and ends with a 2-character suffix.
        Dim id As String = mGetNewID()
        Assert.Equal(20, id.Length)
        Assert.StartsWith(Now.ToString("yyyyMMdd"), id)
        Assert.Equal("K000", id.Substring(14, 4))
        Dim indexed As String = mGetNewID(7)
        ' When an index is given, it takes three digits at position 14, for example 7 becomes
        ' "007". That leaves 19 characters.
        Assert.Equal(19, indexed.Length)
        Assert.Equal("007", indexed.Substring(14, 3))
        ' Only the last three digits of the index are kept, so 1234 gives "234".
        Assert.Equal("234", mGetNewID(1234).Substring(14, 3))
    End Sub
End Class
