' Stand-in for the Crystal Reports engine (CrystalDecisions.Shared and
' CrystalDecisions.CrystalReports.Engine), which is not served here and does not run on Linux.
' It holds only the members that mInit calls. There is no report definition to render, so Export
' writes an empty file where the disk destination names.
Imports System.IO

Namespace CrystalDecisions.Shared
    Public Enum ExportDestinationType
        DiskFile
    End Enum

    Public Enum ExportFormatType
        Excel
    End Enum

    ''' <summary>
    ''' Where and in which format a report is exported
    ''' </summary>
    Public Class ExportOptions
        Public Property ExportDestinationType As ExportDestinationType
        Public Property ExportFormatType As ExportFormatType
        Public Property DestinationOptions As Object
    End Class

    ''' <summary>
    ''' The file a disk export writes
    ''' </summary>
    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String
    End Class
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    ''' <summary>
    ''' A report that can be exported to disk
    ''' </summary>
    Public Class ReportDocument
        Public ReadOnly Property ExportOptions As New CrystalDecisions.Shared.ExportOptions

        ''' <summary>
        ''' Writes the file named by ExportOptions.DestinationOptions
        ''' </summary>
        Public Sub Export()
            Dim dest As CrystalDecisions.Shared.DiskFileDestinationOptions = ExportOptions.DestinationOptions
            File.WriteAllText(dest.DiskFileName, String.Empty)
        End Sub
    End Class
End Namespace
