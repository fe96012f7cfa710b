' Plain stand-in for the Crystal Reports engine (no report engine can be had here): the export formats CrystalExport uses.
Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        WordForWindows
        Excel
        PortableDocFormat
    End Enum
End Namespace
