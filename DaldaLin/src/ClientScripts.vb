Imports System.Web
Imports System.Web.UI

' class de scripts: alerts and confirmations written into the current page.
Public Class ClientScripts
    Public Sub ClientAlert(ByVal Mensagem As String)
        Dim pagina As Page = HttpContext.Current.Handler
        pagina.ClientScript.RegisterStartupScript(GetType(ClientScripts), Guid.NewGuid.ToString, "alert('" & TextoJs(Mensagem) & "');", True)
    End Sub

    Public Sub ConfirmarExclusao(ByVal Botao As WebControl, ByVal Mensagem As String)
        If Botao Is Nothing Then Exit Sub
        Botao.Attributes("onclick") = "return confirm('" & TextoJs(Mensagem) & "');"
    End Sub

    ' The two characters \n stay a line break for JavaScript; other backslashes, quotes and real newlines are escaped.
    Private Function TextoJs(ByVal Texto As String) As String
        Texto = Text.RegularExpressions.Regex.Replace(Texto & "", "\\(?!n)", "\\")
        Texto = Replace(Replace(Replace(Texto, "'", "\'"), vbCrLf, "\n"), vbLf, "\n")
        Return Replace(Replace(Texto, vbCr, "\n"), "</", "<\/")
    End Function
End Class
