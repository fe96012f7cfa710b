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

        ''' <summary>
        ''' Each call appends a line, so setting one name twice lists it twice, whereas the real
        ''' ReportDocument keeps one current value per parameter.
        ''' </summary>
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

        ' Helvetica text lines, 70 to a page; each page is a page object and its content stream, after the catalog,
        ' the page tree and the font; the xref table holds every object's offset.
        Private Shared Function Pdf(ByVal linhas As List(Of String)) As Byte()
            Dim latin1 As Encoding = Encoding.GetEncoding(28591)
            Dim paginas As Integer = Math.Max(1, (linhas.Count + 69) \ 70)
            Dim kids As New StringBuilder
            Dim objetos As New List(Of String)({"", "", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"})
            For p As Integer = 0 To paginas - 1
                Dim texto As New StringBuilder("BT /F1 9 Tf 40 800 Td 11 TL")
                For Each l As String In linhas.GetRange(p * 70, Math.Min(70, linhas.Count - p * 70))
                    texto.Append(" (" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbTab, "  ") & ") '")
                Next
                texto.Append(" ET")
                kids.Append(" " & (objetos.Count + 1) & " 0 R")
                objetos.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents " & (objetos.Count + 2) & " 0 R /Resources << /Font << /F1 3 0 R >> >> >>")
                objetos.Add("<< /Length " & latin1.GetByteCount(texto.ToString()) & " >>" & vbLf & "stream" & vbLf & texto.ToString() & vbLf & "endstream")
            Next
            objetos(0) = "<< /Type /Catalog /Pages 2 0 R >>"
            objetos(1) = "<< /Type /Pages /Kids [" & kids.ToString() & " ] /Count " & paginas & " >>"
            Dim sb As New StringBuilder("%PDF-1.4" & vbLf)
            Dim xref As New StringBuilder("xref" & vbLf & "0 " & (objetos.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For i As Integer = 0 To objetos.Count - 1
                xref.Append(sb.Length.ToString("0000000000") & " 00000 n " & vbLf)
                sb.Append((i + 1) & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
            Next
            Dim inicio As Integer = sb.Length
            sb.Append(xref.ToString() & "trailer << /Size " & (objetos.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & inicio & vbLf & "%%EOF" & vbLf)
            Return latin1.GetBytes(sb.ToString())
        End Function
    End Class
End Namespace
