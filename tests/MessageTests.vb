Imports InitModule
Imports Xunit

''' <summary>
''' Each test reseeds message_text and reloads the message table, so both tests see exactly one
''' message.
''' </summary>
Public Class MessageTests
    Public Sub New()
        Db.Exec("DELETE FROM message_text")
        ' The columns are id, VN text, EN text, VN caption and EN caption.
        Db.Exec("INSERT INTO message_text VALUES (@p0, @p1, @p2, @p3, @p4)", "MSG_SAVE", "Lưu thành công", "Saved", "Thông báo", "Notice")
        mInitHasMessage()
    End Sub

    <Fact>
    Public Sub GivesMessageTextAndCaptionInEitherLanguage()
        Assert.Equal("Lưu thành công", mGetMessageText("MSG_SAVE"))
        Assert.Equal("Thông báo", mGetMessageCaption("MSG_SAVE"))
        mStrLang = "EN"
        Assert.Equal("Saved", mGetMessageText("MSG_SAVE"))
        Assert.Equal("Notice", mGetMessageCaption("MSG_SAVE"))
        ' Ids are matched exactly as stored. "msg_save" misses and falls back to the given text.
        Assert.Equal("given", mGetMessageText("msg_save", "given"))
        ' The caption has its own fallback, used for an unknown id.
        Assert.Equal("cap", mGetMessageCaption("MSG_NONE", "cap"))
        mStrLang = "VN"
    End Sub

    <Fact>
    Public Sub ShowsEachBoxType()
        Using box As New ModalWatcher
            ' A warning box answers OK and uses the caption and text of the current language.
            Assert.Equal(DialogResult.OK, mShowMessage("MSG_SAVE", mCONST_WARN))
            Assert.Equal("Thông báo", box.Shown.Text)
            Assert.Equal("Lưu thành công", box.BoxText)
            Assert.Equal("Warning", box.BoxAlert)
        End Using
        Using box As New ModalWatcher
            ' For an id that is not stored, the given text and caption are shown instead.
            mShowMessage("MSG_NONE", mCONST_ERROR, "Lỗi ghi", "Lỗi")
            Assert.Equal("Lỗi", box.Shown.Text)
            Assert.Equal("Lỗi ghi", box.BoxText)
            Assert.Equal("Error", box.BoxAlert)
        End Using
        ' The watcher answers the box with No, and that answer is what mShowMessage returns.
        Using box As New ModalWatcher(DialogResult.No)
            Assert.Equal(DialogResult.No, mShowMessage("MSG_SAVE", mCONST_YESNO))
            Assert.Equal("Question", box.BoxAlert)
        End Using
        Using box As New ModalWatcher
            ' An unknown box type returns None. DoEvents gives any pending box a chance to appear
            ' before the test checks that none was shown.
            Assert.Equal(DialogResult.None, mShowMessage("MSG_SAVE", "BOGUS"))
            Application.DoEvents()
            Assert.Null(box.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub ShowsAnExceptionWithItsStack()
        Using box As New ModalWatcher
            ' The box text starts with the exception's type and message, which is how
            ' Exception.ToString begins, followed by the stack.
            mShowException(New InvalidOperationException("hỏng"))
            Assert.Equal("Cảnh báo lỗi", box.Shown.Text)
            Assert.StartsWith("System.InvalidOperationException: hỏng", box.BoxText)
        End Using
    End Sub
End Class
