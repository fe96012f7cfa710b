Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

' Exporta um relatório: runs the report's procedure (logonnew's last argument) with the added parameters and hands the
' rows to the report document, which writes them in the export type chosen on the page.
Public Class CrystalExport
    Public objCrystalReportDocument As New ReportDocument
    Private Comando As New SqlCommand

    Public Sub addparameter(ByVal Nome As String, ByVal Valor As Object)
        Comando.Parameters.AddWithValue(Nome, Valor)
        objCrystalReportDocument.SetParameterValue(Nome, Valor)
    End Sub

    Public Sub logonnew(ByVal Servidor As String, ByVal Banco As String, ByVal Usuario As String, ByVal Senha As String, ByVal Device As String)
        Comando.Connection = New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & Banco & ";User ID=" & Usuario & ";Password=" & Senha & ";Encrypt=false")
        Comando.CommandText = Device
        Comando.CommandType = CommandType.StoredProcedure
    End Sub

    Public Function relacionar(ByVal Tipo As String) As String
        Select Case LCase(Tipo).TrimStart("."c)
            Case "doc" : Return "application/msword"
            Case "xls" : Return "application/vnd.ms-excel"
            Case Else : Return "application/pdf"
        End Select
    End Function

    ' Writes the export into Pasta under the web root with a name of its own; Padrao is the type used for an unknown Tipo.
    Public Function CreateReport(ByVal Pasta As String, ByVal Tipo As String, ByVal Padrao As String) As String
        Dim tabela As New DataTable
        Using Comando.Connection
            Call New SqlDataAdapter(Comando).Fill(tabela)
        End Using
        objCrystalReportDocument.SetDataSource(tabela)
        Dim ext As String = LCase(Tipo).TrimStart("."c)
        If ext <> "doc" And ext <> "xls" Then ext = LCase(Padrao)
        Dim formato As ExportFormatType = ExportFormatType.PortableDocFormat
        If ext = "doc" Then formato = ExportFormatType.WordForWindows
        If ext = "xls" Then formato = ExportFormatType.Excel
        Dim caminho As String = System.IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, Pasta)
        System.IO.Directory.CreateDirectory(caminho)
        caminho = System.IO.Path.Combine(caminho, Guid.NewGuid().ToString("N") & "." & ext)
        objCrystalReportDocument.ExportToDisk(formato, caminho)
        Return caminho
    End Function
End Class
