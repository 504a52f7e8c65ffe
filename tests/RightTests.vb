Imports InitModule
Imports Xunit

Public Class RightTests
    Public Sub New()
        Db.Exec("DELETE FROM rights; DELETE FROM authorities")
        Db.Exec("INSERT INTO rights VALUES (@p0, true, true, false, false), (@p1, true, true, true, true)", 1, 3)
        ' In this data, boss maps to right 3 with all four flags true, clerk to right 1 with the
        ' first two true, and odd to right 9, which has no rights row. The user nobody has no
        ' authorities row at all.
        Db.Exec("INSERT INTO authorities VALUES (@p0, @p3, @p4), (@p1, @p3, @p5), (@p2, @p3, @p6)", "boss", "clerk", "odd", "FRM_VOUCHER", 3, 1, 9)
    End Sub

    ''' <summary>
    ''' Builds a form whose tagged controls sit at different depths: directly on the form, in a
    ''' panel, in a SplitContainer's Panel2 and in a MenuStrip. Rights handling must therefore reach
    ''' nested controls.
    ''' </summary>
    Private Shared Function VoucherForm() As Form
        Dim frm As New Form
        Dim pnl As New Panel With {.Name = "pnlButtons"}
        pnl.Controls.Add(New Button With {.Name = "btnDelete", .Tag = "PEMISSIONDELETE"})
        pnl.Controls.Add(New Button With {.Name = "btnPrint", .Tag = "TMP_IN"})
        Dim split As New SplitContainer
        split.Panel2.Controls.Add(New Button With {.Name = "btnSplitPrint", .Tag = "TMP_IN"})
        Dim menu As New MenuStrip With {.Name = "mnuMain"}
        menu.Items.AddRange({New ToolStripMenuItem With {.Tag = "0"}, New ToolStripSeparator})
        frm.Controls.AddRange({New Button With {.Name = "btnSave", .Tag = "0"}, New Button With {.Name = "btnAdd", .Tag = "PEMISSIONADD", .Enabled = False},
                               New Button With {.Name = "btnClose", .Tag = "CHECKRIGHTNONE", .Enabled = False}, pnl, split, menu})
        Return frm
    End Function

    ''' <summary>
    ''' Searches all descendants and takes the first match, so a missing name throws rather than
    ''' returning False.
    ''' </summary>
    Private Shared Function Enabled(ByVal frm As Form, ByVal name As String) As Boolean
        Return frm.Controls.Find(name, True)(0).Enabled
    End Function

    <Fact>
    Public Sub SetsButtonsByTheUsersRights()
        For Each user As String In {"boss", "nobody", "odd"}
            mUserID = user
            Using frm As Form = VoucherForm()
                mSetRightForm(frm, "FRM_VOUCHER")
                ' Every tagged control, nested or not, is enabled only for boss. Users without a
                ' usable rights row get each of these disabled.
                Assert.Equal(user = "boss", Enabled(frm, "btnSave"))
                Assert.Equal(user = "boss", Enabled(frm, "btnDelete"))
                Assert.Equal(user = "boss", Enabled(frm, "btnPrint"))
                Assert.Equal(user = "boss", Enabled(frm, "btnSplitPrint"))
                ' The menu is a direct child of the form, so a shallow search finds it.
                Dim menu As MenuStrip = frm.Controls.Find("mnuMain", False)(0)
                ' The strip itself stays enabled while its tagged item follows the rights.
                Assert.True(menu.Enabled)
                Assert.Equal(user = "boss", menu.Items(0).Enabled)
                ' CHECKRIGHTNONE starts disabled and is expected to stay so even for boss.
                Assert.False(Enabled(frm, "btnClose"))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ChangedRightsOnlyDisable()
        mUserID = "clerk"
        Using frm As Form = VoucherForm()
            ' This variant only disables. btnAdd started disabled and stays so, while btnSave,
            ' tagged 0, is left enabled.
            mSetButtonFormEnableChanged(frm, "FRM_VOUCHER")
            Assert.True(Enabled(frm, "btnSave"))
            Assert.False(Enabled(frm, "btnAdd"))
            Assert.False(Enabled(frm, "btnDelete"))
            Assert.False(Enabled(frm, "btnPrint"))
            Assert.False(Enabled(frm, "btnSplitPrint"))
        End Using
    End Sub

    <Fact>
    Public Sub SetsContextMenuItemsByTheUsersRights()
        mUserID = "clerk"
        Using menu As New ContextMenuStrip
            menu.Items.Add(New ToolStripMenuItem With {.Tag = "PEMISSIONEDIT", .Enabled = False})
            menu.Items.Add(New ToolStripMenuItem With {.Tag = "PEMISSIONPRINT"})
            menu.Items.Add(New ToolStripMenuItem With {.Tag = "CHECKRIGHTNONE", .Enabled = False})
            menu.Items.Add(New ToolStripSeparator)
            ' Unlike mSetButtonFormEnableChanged, this call may enable items: for clerk, the edit
            ' item goes from off to on, print is turned off and CHECKRIGHTNONE stays off. The
            ' separator must be passed over without error.
            mSetRightContextMenu(menu, "FRM_VOUCHER")
            Assert.True(menu.Items(0).Enabled)
            Assert.False(menu.Items(1).Enabled)
            Assert.False(menu.Items(2).Enabled)
        End Using
    End Sub
End Class
