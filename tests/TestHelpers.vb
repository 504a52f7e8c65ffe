Imports System.Configuration
Imports System.Linq
Imports Npgsql
Imports Xunit

' The module's state is shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the rows a test needs into the database that the tests' .config names
''' </summary>
Friend Module Db
    ''' <summary>
    ''' Runs sql with values bound to @p0, @p1, ...
    ''' </summary>
    Friend Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
            con.Open()
            Using cmd As New NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module

''' <summary>
''' Hands the next modal window (a message box or a dialog) to an action from a WinForms Timer,
''' so that no test waits on it. Under Mono a message box is a Form whose Text is its caption.
''' </summary>
Friend Class ModalWatcher
    Implements IDisposable
    Private ReadOnly mTimer As New Timer With {.Interval = 100}
    Public Shown As Form
    Public BoxText As String
    Public BoxAlert As String

    ''' <summary>
    ''' Clicks the box's button named after choice (Mono's box buttons carry no DialogResult), or
    ''' closes a dialog
    ''' </summary>
    Public Sub New(Optional ByVal choice As DialogResult = DialogResult.OK)
        AddHandler mTimer.Tick, Sub()
                                    Dim frm As Form = Application.OpenForms.Cast(Of Form)().ToList().FirstOrDefault(Function(f) f.Modal)
                                    If frm Is Nothing Then Return
                                    mTimer.Stop()
                                    Shown = frm
                                    If frm.GetType().Name <> "MessageBoxForm" Then
                                        frm.Close()
                                        Return
                                    End If
                                    BoxText = Field(frm, "msgbox_text")
                                    BoxAlert = Field(frm, "alert_type").ToString()
                                    frm.Controls.OfType(Of Button)().First(Function(b) String.Equals(b.Text, choice.ToString(), StringComparison.OrdinalIgnoreCase)).PerformClick()
                                End Sub
        mTimer.Start()
    End Sub

    Private Shared Function Field(ByVal frm As Form, ByVal name As String) As Object
        Return frm.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
