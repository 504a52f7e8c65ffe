' Stand-in for the Excel interop types (ApplicationClass, Workbook, Worksheet): there is no Excel
' and no COM here. It holds only the members that mInit calls. Cells keep the values written to
' them, and a workbook saves its active sheet as plain text, a row a line, values tab-separated.
Imports System.IO
Imports System.Linq

Namespace Excel
    ''' <summary>
    ''' The spreadsheet program: its cells and columns are those of the active sheet
    ''' </summary>
    Public Class ApplicationClass
        Public ReadOnly Property Workbooks As New Workbooks

        Public ReadOnly Property Columns As Range
            Get
                Return Workbooks.Active.ActiveSheet.Columns
            End Get
        End Property

        Public WriteOnly Property Cells(ByVal row As Integer, ByVal col As Integer) As Object
            Set(ByVal value As Object)
                Workbooks.Active.ActiveSheet.Cells(row, col) = value
            End Set
        End Property

        Public Sub Quit()
            Workbooks.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' The open workbooks; the one added last is active
    ''' </summary>
    Public Class Workbooks
        Inherits List(Of Workbook)

        Public ReadOnly Property Active As Workbook
            Get
                Return Me(Count - 1)
            End Get
        End Property

        Public Overloads Function Add() As Workbook
            Dim wb As New Workbook
            MyBase.Add(wb)
            Return wb
        End Function
    End Class

    ''' <summary>
    ''' A workbook of one sheet
    ''' </summary>
    Public Class Workbook
        Public ReadOnly Property ActiveSheet As New Worksheet

        ''' <summary>
        ''' Writes the sheet's rows to path, a row a line, values tab-separated
        ''' </summary>
        Public Sub SaveCopyAs(ByVal path As String)
            Dim lines As New List(Of String)
            For row As Integer = 1 To ActiveSheet.MaxRow
                Dim values As New List(Of String)
                For col As Integer = 1 To ActiveSheet.MaxCol
                    values.Add(ActiveSheet.Cells(row, col) & String.Empty)
                Next
                lines.Add(String.Join(vbTab, values))
            Next
            File.WriteAllLines(path, lines)
        End Sub

        Public Sub Close(ByVal saveChanges As Boolean, ByVal fileName As String)
            If saveChanges Then
                SaveCopyAs(fileName)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A sheet: its cell values
    ''' </summary>
    Public Class Worksheet
        Private ReadOnly mCells As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        Public ReadOnly Property Columns As New Range

        Public Property Cells(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Dim value As Object = Nothing
                mCells.TryGetValue(Tuple.Create(row, col), value)
                Return value
            End Get
            Set(ByVal value As Object)
                mCells(Tuple.Create(row, col)) = value
            End Set
        End Property

        Public ReadOnly Property MaxRow As Integer
            Get
                Return If(mCells.Count = 0, 0, mCells.Keys.Max(Function(k) k.Item1))
            End Get
        End Property

        Public ReadOnly Property MaxCol As Integer
            Get
                Return If(mCells.Count = 0, 0, mCells.Keys.Max(Function(k) k.Item2))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A sheet's columns. The plain-text file keeps no column widths, so setting or fitting them
    ''' changes nothing that is saved.
    ''' </summary>
    Public Class Range
        Public Function Item(ByVal column As String) As Range
            Return Me
        End Function

        Public WriteOnly Property ColumnWidth As Double
            Set(ByVal value As Double)
            End Set
        End Property

        Public Sub AutoFit()
        End Sub
    End Class
End Namespace
