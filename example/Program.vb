Imports InitModule

''' <summary>
''' A caller of mInit: reads the settings, loads texts, messages and icons, then shows a small
''' form with its captions from the database and its buttons set by the rights of user "demo".
''' </summary>
Module Program
    Sub Main()
        mInitConfig()
        mInitHasControlText()
        mInitHasMessage()
        mInitHasIcon()
        mUserID = "demo"

        Dim frm As New Form With {.Name = "frmExample", .ClientSize = New Size(460, 320)}
        Dim left As Integer = 10
        For Each pair As String() In {New String() {"btnAdd", "PEMISSIONADD"}, New String() {"btnEdit", "PEMISSIONEDIT"},
                                      New String() {"btnDelete", "PEMISSIONDELETE"}, New String() {"btnPrint", "PEMISSIONPRINT"}}
            frm.Controls.Add(New Button With {.Name = pair(0), .Text = pair(0), .Tag = pair(1), .Location = New Point(left, 10), .Width = 100})
            left += 110
        Next
        Dim grp As New GroupBox With {.Name = "grpInfo", .Location = New Point(10, 45), .Size = New Size(440, 60)}
        grp.Controls.Add(New Label With {.Name = "lblName", .Location = New Point(10, 25), .Width = 120})
        grp.Controls.Add(New TextBox With {.Name = "txtName", .Location = New Point(140, 22), .Width = 280})
        frm.Controls.Add(grp)
        Dim grid As New UserCtr.DataGridView With {.Name = "grdList", .Location = New Point(10, 115), .Size = New Size(440, 195)}
        grid.Columns.Add("colCode", "colCode")
        grid.Columns.Add("colName", "colName")
        frm.Controls.Add(grid)

        mSetRightForm(frm, "FRM_EXAMPLE")
        mShowFrom(frm)
        Application.Run(frm)
    End Sub
End Module
