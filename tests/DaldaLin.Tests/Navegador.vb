' Drives the running site as a browser does: GET a page, keep its cookies, post its form back with the
' values of its inputs (disabled ones left out, as a browser does), the button pressed or __EVENTTARGET.
Public Class Navegador
    Private ReadOnly cliente As HttpClient
    Public Html As String = ""
    Public Url As Uri

    Public Sub New(Optional ByVal site As String = "http://127.0.0.1:8080/")
        Dim manipulador As New HttpClientHandler With {.CookieContainer = New CookieContainer}
        cliente = New HttpClient(manipulador) With {.BaseAddress = New Uri(site)}
    End Sub

    Public Function Abrir(ByVal caminho As String) As String
        Return Receber(cliente.GetAsync(caminho).Result)
    End Function

    ' Posts the current form. campos: name/value pairs that replace or add to the form's own values.
    Public Function Enviar(ByVal botao As String, ParamArray campos() As String) As String
        Return Postar(New FormUrlEncodedContent(Formulario(botao, campos)))
    End Function

    ' Posts the current form as multipart/form-data, as a browser sends a file upload: the bytes go as the file
    ' nomeArquivo of the file input campoArquivo.
    Public Function EnviarArquivo(ByVal botao As String, ByVal campoArquivo As String, ByVal nomeArquivo As String, ByVal bytes() As Byte, ParamArray campos() As String) As String
        Dim corpo As New MultipartFormDataContent
        For Each v As KeyValuePair(Of String, String) In Formulario(botao, campos)
            corpo.Add(New StringContent(v.Value), v.Key)
        Next
        corpo.Add(New ByteArrayContent(bytes), campoArquivo, nomeArquivo)
        Return Postar(corpo)
    End Function

    ' A postback raised by a control (a link button, a grid command, an AutoPostBack list).
    Public Function Evento(ByVal alvo As String, Optional ByVal argumento As String = "", Optional ByVal campo As String = Nothing, Optional ByVal valor As String = Nothing) As String
        If campo Is Nothing Then Return Enviar(Nothing, "__EVENTTARGET", alvo, "__EVENTARGUMENT", argumento)
        Return Enviar(Nothing, "__EVENTTARGET", alvo, "__EVENTARGUMENT", argumento, campo, valor)
    End Function

    Public Function Entrar(Optional ByVal login As String = "ADMIN", Optional ByVal senha As String = "ADMIN") As String
        Abrir("Login.aspx")
        Return Enviar("btnEntrar", "edtusuario", login, "edtsenha", senha)
    End Function

    ' The texts of the alert() calls the page carries.
    Public Function Alertas() As List(Of String)
        Return Regex.Matches(Html, "alert\('((?:[^'\\]|\\.)*)'\)").Select(Function(m) Regex.Unescape(m.Groups(1).Value)).ToList()
    End Function

    ' The value of an input, or the selected value of a list.
    Public Function Valor(ByVal nome As String) As String
        Dim v As String = Nothing
        ValoresDoFormulario(True).TryGetValue(nome, v)
        Return v
    End Function

    Public Function Desabilitado(ByVal nome As String) As Boolean
        Return Regex.IsMatch(Tag("(?:input|select|textarea)", nome), "disabled=")
    End Function

    ' The form's own values, the button pressed and the name/value pairs given.
    Private Function Formulario(ByVal botao As String, ByVal campos() As String) As Dictionary(Of String, String)
        Dim valores As Dictionary(Of String, String) = ValoresDoFormulario()
        If botao IsNot Nothing Then valores(botao) = Atributo(Tag("input", botao), "value")
        For i As Integer = 0 To campos.Length - 1 Step 2
            valores(campos(i)) = campos(i + 1)
        Next
        Return valores
    End Function

    Private Function Postar(ByVal corpo As HttpContent) As String
        Dim acao As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return Receber(cliente.PostAsync(New Uri(Url, acao), corpo).Result)
    End Function

    Private Function Receber(ByVal resposta As HttpResponseMessage) As String
        Url = resposta.RequestMessage.RequestUri
        Html = resposta.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Private Function Tag(ByVal tipo As String, ByVal nome As String) As String
        Return Regex.Match(Html, "<" & tipo & "\b[^>]*\bname=""" & Regex.Escape(nome) & """[^>]*>").Value
    End Function

    Private Shared Function Atributo(ByVal tag As String, ByVal nome As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\b" & nome & "=""([^""]*)""").Groups(1).Value)
    End Function

    Private Function ValoresDoFormulario(Optional ByVal comDesabilitados As Boolean = False) As Dictionary(Of String, String)
        Dim valores As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim tipo As String = Atributo(m.Value, "type").ToLower()
            Dim nome As String = Atributo(m.Value, "name")
            If nome = "" OrElse tipo = "submit" OrElse tipo = "button" OrElse tipo = "image" OrElse tipo = "file" Then Continue For
            If Not comDesabilitados AndAlso m.Value.Contains("disabled=") Then Continue For
            If (tipo = "checkbox" OrElse tipo = "radio") AndAlso Not m.Value.Contains("checked=") Then Continue For
            valores(nome) = If(tipo = "checkbox" AndAlso Atributo(m.Value, "value") = "", "on", Atributo(m.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            If Not comDesabilitados AndAlso m.Groups(1).Value.Contains("disabled=") Then Continue For
            Dim opcoes As MatchCollection = Regex.Matches(m.Groups(2).Value, "<option\b[^>]*>")
            Dim escolhida As Match = opcoes.FirstOrDefault(Function(o) o.Value.Contains("selected="))
            If escolhida Is Nothing Then escolhida = opcoes.FirstOrDefault()
            If escolhida IsNot Nothing Then valores(Atributo(m.Groups(1).Value, "name")) = Atributo(escolhida.Value, "value")
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.Singleline)
            If comDesabilitados OrElse Not m.Groups(1).Value.Contains("disabled=") Then valores(Atributo(m.Groups(1).Value, "name")) = WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ChrW(10))
        Next
        Return valores
    End Function
End Class
