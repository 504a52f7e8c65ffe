Imports InitModule
Imports Xunit

''' <summary>
''' These tests cover showing forms, MDI children, Escape handling, label text, combo binding and
''' merged grid headers.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' A form whose key presses the test can raise
    ''' </summary>
    Private Class KeyForm
        Inherits Form
        ''' <summary>
        ''' Press calls the protected OnKeyDown directly, so key handlers run without a real
        ''' keyboard.
        ''' </summary>
        Public Sub Press(ByVal key As Keys)
            OnKeyDown(New KeyEventArgs(key))
        End Sub
    End Class

    <Fact>
    Public Sub ShowsFormWithTheTitleOfTheLanguage()
        ' Both the language and the EN title are shared settings, and the form title is taken from
        ' them.
        mStrLang = "EN"
        mStrTitleFormEN = "Business software"
        Using frm As New Form
            mShowFrom(frm)
            Assert.True(frm.Visible)
            Assert.Equal("Business software", frm.Text)
            Assert.False(frm.ShowInTaskbar)
            ' KeyPreview lets the form see key presses before its controls do.
            Assert.True(frm.KeyPreview)
        End Using
        ' The language is put back to VN so other tests keep the default.
        mStrLang = "VN"
    End Sub

    <Fact>
    Public Sub ShowsDialogCentred()
        mStrTitleFormVN = "Phần mềm"
        ' ModalWatcher records the form that mShowFromDialog shows modally.
        Using frm As New Form, dialog As New ModalWatcher
            mShowFromDialog(frm)
            Assert.Same(frm, dialog.Shown)
            Assert.Equal("Phần mềm", frm.Text)
            Assert.Equal(FormStartPosition.CenterScreen, frm.StartPosition)
        End Using
    End Sub

    <Fact>
    Public Sub KeepsOneMdiChildAName()
        mStrTitleFormVN = "Phần mềm"
        Using parent As New Form With {.IsMdiContainer = True}
            parent.Show()
            Dim first As New Form With {.Name = "frmList"}
            mShowMDI(first, parent)
            ' The second name differs only in case, so the first child is disposed and replaced.
            ' That is why two children remain, not three.
            mShowMDI(New Form With {.Name = "FRMLIST"}, parent)
            mShowMDI(New Form With {.Name = "frmOther"}, parent)
            Assert.True(first.IsDisposed)
            Assert.Equal(2, parent.MdiChildren.Length)
            ' MDI children also get the VN title.
            Assert.Equal("Phần mềm", parent.MdiChildren(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub EscapeClosesTheForm()
        Dim frm As New KeyForm
        frm.Show()
        mCloseOnEscape(frm)
        ' Enter must leave the form open. Only Escape closes it.
        frm.Press(Keys.Enter)
        Assert.False(frm.IsDisposed)
        frm.Press(Keys.Escape)
        ' Closing the shown form disposes it, which is what Escape is expected to do.
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub ShortensTheFirstPartToFitTheLabel()
        Using lbl As New Label With {.Width = 300, .Font = New Font(FontFamily.GenericSansSerif, 8.25F)}
            Assert.Equal("Công ty A - Chi nhánh 1", mGetTextForLabelInfo(lbl, "Công ty A", "Chi nhánh 1"))
            ' An empty second part gives the first part alone, with no " - ".
            Assert.Equal("Công ty A", mGetTextForLabelInfo(lbl, "Công ty A", ""))
            Dim result As String = mGetTextForLabelInfo(lbl, New String("x"c, 50), "B")
            ' The 50-character first part does not fit the 300-pixel label. It is cut to 39
            ' characters plus "...", and the second part is kept whole.
            Assert.Equal(New String("x"c, 39) & "... - B", result)
        End Using
    End Sub

    <Fact>
    Public Sub FillsComboBoxesInTheLanguage()
        Dim table As New DataTable
        table.Columns.Add("ID")
        table.Columns.Add("NameVN")
        table.Columns.Add("NameEN")
        table.Rows.Add("TM", "Tiền mặt", "Cash")
        ' In a DictionaryEntry list, Key holds the VN name and Value holds the EN name.
        Dim list As New ArrayList From {New DictionaryEntry("Tiền mặt", "Cash")}
        Using frm As New Form, cbo As New ComboBox, grid As New DataGridView
            ' The combo is put on a form so it has a BindingContext. Without one, SelectedValue
            ' would not follow the data source.
            frm.Controls.Add(cbo)
            mStrLang = "EN"
            ' With EN active, the display member is NameEN, so the item reads "Cash".
            mLoadComboBox(cbo, table, "ID", "NameVN", "NameEN")
            Assert.Equal("Cash", cbo.GetItemText(cbo.Items(0)))
            Assert.Equal("TM", cbo.SelectedValue)
            mStrLang = "VN"
            mLoadComboBox(cbo, list, "Value", "Key", "Value")
            Assert.Equal("Tiền mặt", cbo.GetItemText(cbo.Items(0)))
            Dim column As New DataGridViewComboBoxColumn
            mLoadComboBoxColumn(column, table, "ID", "NameVN", "NameEN")
            ' Under VN, the grid combo column shows the NameVN member.
            Assert.Equal("NameVN", column.DisplayMember)
            mStrLang = "EN"
            mLoadComboBoxColumn(column, list, "Key", "Key", "Value")
            ' The list is bound as it is, not copied into a table.
            Assert.Same(list, column.DataSource)
            Assert.Equal("Value", column.DisplayMember)
        End Using
        mStrLang = "VN"
    End Sub

    <Fact>
    Public Sub PaintsTheMergedHeaderOverTheColumns()
        Using frm As New Form With {.Width = 500, .Height = 300}, grid As New UserCtr.DataGridView With {.Dock = DockStyle.Fill}
            For Each name As String In {"colA", "colB", "colC"}
                grid.Columns.Add(name, name)
            Next
            frm.Controls.Add(grid)
            frm.Show()
            ' Drawing goes onto a fresh bitmap, whose pixels start transparent (ARGB 0). Any paint
            ' shows up as a changed pixel.
            Using bmp As New Bitmap(grid.Width, grid.Height), g As Graphics = Graphics.FromImage(bmp)
                Dim args As New PaintEventArgs(g, grid.ClientRectangle)
                ' With only columns 0 to 2 present, a span ending at index 3 is expected to paint
                ' nothing.
                mMergeHeader(grid, grid, args, 0, 3, "Nhóm", Color.Red, Color.Black, True)
                Dim r As Rectangle = grid.GetCellDisplayRectangle(0, -1, True)
                Assert.Equal(0, bmp.GetPixel(r.X + 3, r.Y + 4).ToArgb())
                ' The span 0 to 1 includes both ends. Red fills from column 0 up to near column
                ' 1's right edge.
                mMergeHeader(grid, grid, args, 0, 1, "Nhóm", Color.Red, Color.Black, True)
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(r.X + 3, r.Y + 4).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(grid.GetCellDisplayRectangle(1, -1, True).Right - 5, r.Y + 4).ToArgb())
                ' Only columns inside the span have their header alignment set to BottomCenter.
                Assert.Equal(DataGridViewContentAlignment.BottomCenter, grid.Columns(1).HeaderCell.Style.Alignment)
                Assert.NotEqual(DataGridViewContentAlignment.BottomCenter, grid.Columns(2).HeaderCell.Style.Alignment)
            End Using
        End Using
    End Sub
End Class
