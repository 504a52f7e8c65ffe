Imports InitModule
Imports Xunit

''' <summary>
''' The control_text rows seeded here drive captions in both languages.
''' </summary>
Public Class CaptionTests
    Public Sub New()
        Db.Exec("DELETE FROM control_text")
        For Each row As String() In {New String() {"btnSave", "Lưu", "Save"}, New String() {"grpMain", "Chứng từ", "Voucher"},
                                     New String() {"lblCode", "Mã", "Code"}, New String() {"colAmount", "Số tiền", "Amount"},
                                     New String() {"mnuCopy", "Sao chép", "Copy"}}
            Db.Exec("INSERT INTO control_text (name, vn_text, en_text) VALUES (@p0, @p1, @p2)", row(0), row(1), row(2))
        Next
        ' The text table is read into memory once, so it must be reloaded after the rows are
        ' inserted.
        mInitHasControlText()
    End Sub

    <Fact>
    Public Sub FillsFormCaptionsFromTheDatabaseInEitherLanguage()
        For Each lang As String In {"VN", "EN"}
            ' mStrLang is shared state, and every caption lookup below follows it.
            mStrLang = lang
            Using frm As New Form
                Dim grp As New GroupBox With {.Name = "grpMain"}
                grp.Controls.Add(New Label With {.Name = "lblCode"})
                grp.Controls.Add(New TextBox With {.Name = "txtCode", .Text = "A01"})
                Dim grid As New UserCtr.DataGridView
                grid.Columns.Add("colAmount", "?")
                frm.Controls.AddRange({New Button With {.Name = "btnSave"}, grp, grid})
                ' One call walks the whole form, including the controls inside the group box and
                ' the grid's columns.
                mFillTitleControl(frm)
                Assert.Equal(mGetStringByLang("Lưu", "Save"), frm.Controls("btnSave").Text)
                Assert.Equal(mGetStringByLang("Chứng từ", "Voucher"), grp.Text)
                Assert.Equal(mGetStringByLang("Mã", "Code"), grp.Controls("lblCode").Text)
                ' A control with no control_text row keeps the text it already had.
                Assert.Equal("A01", grp.Controls("txtCode").Text)
                Assert.Equal(mGetStringByLang("Số tiền", "Amount"), grid.Columns(0).HeaderText)
            End Using
        Next
        ' The language is put back to VN so later tests start from the default.
        mStrLang = "VN"
    End Sub

    <Fact>
    Public Sub LooksNamesUpIgnoringCaseAndFallsBackToTheGivenText()
        mStrLang = "EN"
        ' Names are matched in upper case. The caption follows mStrLang (EN) even though "VN" is
        ' the argument passed.
        Assert.Equal("Save", mGetTextControl("BTNSAVE", "VN", "x"))
        Assert.Equal("given", mGetTextControl("btnMissing", "EN", "given"))
        ' A Nothing name falls back to the given text, just like a name that is not in the table.
        Assert.Equal("given", mGetTextControl(Nothing, "EN", "given"))
        mStrLang = "FR"
        Assert.Equal("given", mGetTextControl("btnSave", "FR", "given"))
        ' Any language other than VN or EN yields an empty string.
        Assert.Equal(String.Empty, mGetStringByLang("a", "b"))
        mStrLang = "VN"
    End Sub

    <Fact>
    Public Sub CaptionsMenusButtonsAndPlainControls()
        Using menu As New ContextMenuStrip, btn As New Button, lbl As New Label
            menu.Items.Add(New ToolStripMenuItem With {.Name = "mnuCopy"})
            ' The separator has no name. It must be skipped without changing the named item.
            menu.Items.Add(New ToolStripSeparator)
            mSetTextContextMenuItem(menu)
            Assert.Equal("Sao chép", menu.Items(0).Text)
            mStrLang = "EN"
            mSetCaptionForButton(btn, "Đóng", "Close")
            mSetCaptionForControl(lbl, "Ngày", "Date")
            Assert.Equal("Close", btn.Text)
            Assert.Equal("Date", lbl.Text)
            ' The lower-case "en" matches neither language, so the button keeps "Close" instead of
            ' taking "Shut".
            mStrLang = "en"
            mSetCaptionForButton(btn, "Đóng", "Shut")
            Assert.Equal("Close", btn.Text)
        End Using
        mStrLang = "VN"
    End Sub
End Class
