Imports InitModule
Imports Xunit

Public Class IconTests
    <Fact>
    Public Sub LoadsIconsNamedByTheRowsAndSetsThemOnButtons()
        Db.Exec("DELETE FROM control_text")
        ' There are three rows: one names two icon files, one names a file that does not exist,
        ' and one names no files.
        Db.Exec("INSERT INTO control_text (name, file1, file2) VALUES (@p0, @p1, @p2), (@p3, @p4, NULL), (@p5, NULL, NULL)",
                "btnAdd", "Add.ico", "Edit.ico", "btnGhost", "Missing.ico", "lblPlain")
        ' Both globals are cleared so the assertions see only what this load produces.
        mHasIcon = New Hashtable
        mIconMain = Nothing
        mInitHasIcon()
        Assert.NotNull(mIconMain)
        ' Loading icons also sets the report folder under the program's start path.
        Assert.Equal(Application.StartupPath & "\Reports\", mStrReportFolder)
        Assert.NotNull(CType(mHasIcon("BTNADD"), EntityTier.ImageIconEntity).Icon2)
        ' A missing file gives a Nothing icon, but the entry is still stored.
        Assert.Null(CType(mHasIcon("BTNGHOST"), EntityTier.ImageIconEntity).Icon1)
        ' A row with no file names gets no entry.
        Assert.False(mHasIcon.ContainsKey("LBLPLAIN"))
        Using btn As New Button With {.Name = "btnAdd"}, ghost As New Button With {.Name = "btnGhost"}
            mSetIconButton(btn)
            ' The button image is expected at 16 by 16 pixels.
            Assert.Equal(New Size(16, 16), btn.Image.Size)
            ' Index 1 picks Icon1, which is Nothing for btnGhost. No image is set, but the
            ' alignment still is.
            mSetIconButton(ghost, 1)
            Assert.Null(ghost.Image)
            Assert.Equal(ContentAlignment.MiddleLeft, ghost.ImageAlign)
        End Using
    End Sub
End Class
