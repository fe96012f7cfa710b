' Plain stand-in for the Crystal Reports engine (no report engine can be had here): it renders no .RPT layout, it
' writes the report's name, its parameters and the rows it was given, as a minimal PDF of text lines or a plain table.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Private Nome As String = ""
        Private Parametros As New List(Of String)
        Private Tabela As New DataTable

        Public Sub Load(ByVal filename As String)
            Nome = Path.GetFileNameWithoutExtension(filename.Replace("\", "/"))
            Parametros.Clear()
        End Sub

        Public Sub SetParameterValue(ByVal name As String, ByVal val As Object)
            Parametros.Add(name & " = " & CStr(val))
        End Sub

        Public Sub SetDataSource(ByVal dataTable As DataTable)
            Tabela = dataTable
        End Sub

        Public Sub ExportToDisk(ByVal formatType As ExportFormatType, ByVal fileName As String)
            Dim linhas As New List(Of String)({Nome})
            linhas.AddRange(Parametros)
            For Each r As DataRow In Tabela.Rows
                linhas.Add(String.Join(vbTab, Array.ConvertAll(r.ItemArray, Function(v) CStr(If(IsDBNull(v), "", v)))))
            Next
            If formatType = ExportFormatType.PortableDocFormat Then
                File.WriteAllBytes(fileName, Pdf(linhas))
            Else
                Dim cab As New List(Of String)
                For Each c As DataColumn In Tabela.Columns
                    cab.Add(c.ColumnName)
                Next
                linhas.Insert(Parametros.Count + 1, String.Join(vbTab, cab))
                File.WriteAllText(fileName, String.Join(vbCrLf, linhas) & vbCrLf, Encoding.UTF8)
            End If
        End Sub

        ' One page, one Helvetica text line per entry; offsets of the five objects go into the xref table.
        Private Shared Function Pdf(ByVal linhas As IEnumerable(Of String)) As Byte()
            Dim texto As New StringBuilder("BT /F1 9 Tf 40 800 Td 11 TL")
            For Each l As String In linhas
                texto.Append(" (" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbTab, "  ") & ") '")
            Next
            texto.Append(" ET")
            Dim corpo As String = texto.ToString()
            Dim objetos As String() = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
                "<< /Length " & Encoding.GetEncoding(28591).GetByteCount(corpo) & " >>" & vbLf & "stream" & vbLf & corpo & vbLf & "endstream",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"}
            Dim sb As New StringBuilder("%PDF-1.4" & vbLf)
            Dim xref As New StringBuilder("xref" & vbLf & "0 6" & vbLf & "0000000000 65535 f " & vbLf)
            For i As Integer = 0 To objetos.Length - 1
                xref.Append(sb.Length.ToString("0000000000") & " 00000 n " & vbLf)
                sb.Append((i + 1) & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
            Next
            Dim inicio As Integer = sb.Length
            sb.Append(xref.ToString() & "trailer << /Size 6 /Root 1 0 R >>" & vbLf & "startxref" & vbLf & inicio & vbLf & "%%EOF" & vbLf)
            Return Encoding.GetEncoding(28591).GetBytes(sb.ToString())
        End Function
    End Class
End Namespace
