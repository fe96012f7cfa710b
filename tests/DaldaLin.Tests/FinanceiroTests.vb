' Receivables (CadAReceber.aspx), payables (cadapagar.aspx), write-off (baixatitulo.aspx) and the scanned documents
' of a movement (Digitalizar.aspx).
Public Class FinanceiroTests
    ' Rows of other areas (bank account, supplier) go straight into MariaDB; returns what the query prints.
    Private Shared Function Sql(ByVal texto As String) As String
        Dim info As New Diagnostics.ProcessStartInfo("mariadb") With {.RedirectStandardOutput = True}
        For Each a In {"-S", "/tmp/daldalin/mysqld.sock", "daldalin", "-N", "-e", texto}
            info.ArgumentList.Add(a)
        Next
        Using p = Diagnostics.Process.Start(info)
            Dim saida = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return saida.Trim()
        End Using
    End Function

    ' The grid row (<tr>) holding a cell or link with the given text; "" when none.
    Private Shared Function Linha(ByVal n As Navegador, ByVal texto As String) As String
        Return Regex.Match(n.Html, "<tr[^>]*>(?:(?!</tr>).)*>" & Regex.Escape(texto) & "<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
    End Function

    ' Clicks the grid link of the row holding the given text.
    Private Shared Sub Clicar(ByVal n As Navegador, ByVal texto As String)
        n.Evento(Regex.Match(Linha(n, texto), "__doPostBack\(&#39;([^&]+)&#39;").Groups(1).Value)
    End Sub

    ' Signs in and includes a title of 150,50 due 10/03/2031 on a new account and supplier.
    ' Returns {movement code, account code, supplier code}.
    Private Shared Function NovoTitulo(ByVal n As Navegador, ByVal pagina As String) As String()
        Dim c = Sql("INSERT INTO banco (BcnDescricao) VALUES ('Banco F'); INSERT INTO agencia (AgeDescricao, BcnCodigo) VALUES ('Ag F', LAST_INSERT_ID()); INSERT INTO contabanco (CbcDescricao, AgeCodigo, TcoCodigo) VALUES ('Conta " & Guid.NewGuid().ToString("N").Substring(0, 8) & "', LAST_INSERT_ID(), 1); SET @c = LAST_INSERT_ID(); INSERT INTO cadastro (TcadCodigo, AluNome) VALUES (3, 'Fornecedor F'); SELECT @c, LAST_INSERT_ID();").Split(vbTab)
        n.Entrar()
        n.Abrir(pagina)
        n.Enviar("btnIncluir")
        n.Evento("lstClsDescricao", "", "lstClsDescricao", "1")
        n.Enviar("btnSalvar", "lstTicDescricao", "1", "lstFpgCodigo", "2", "lstfuncodigo", c(1), "lstconta", c(0), "edtRecDtVencimento", "10/03/2031", "edtRecVlrTotalRecebido", "150,50")
        Return {n.Valor("edtMovCodigo"), c(0), c(1)}
    End Function

    ' Opens the search panel and searches by the title's account.
    Private Shared Sub Pesquisar(ByVal n As Navegador, ByVal t() As String)
        n.Enviar("btnPesquisar")
        n.Enviar("Button1", "lstPesConta", t(1))
    End Sub

    <Theory, InlineData("CadAReceber.aspx", "lblreccodigo"), InlineData("cadapagar.aspx", "lblpagcodigo")>
    Public Sub IncluirTitulo(ByVal pagina As String, ByVal codigo As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Assert.Matches("id=""" & codigo & """[^>]*>[0-9]+<", n.Html)
        Assert.Matches("^[0-9]+$", t(0))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub PesquisarTitulo(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        Pesquisar(n, t)
        Assert.Matches("10/03/2031.*150,50.*>N<", Linha(n, t(0)))
        n.Enviar("Button1", "lstPesConta", t(1), "lsttipovalor", "<", "edtPEsValor", "100")
        Assert.Equal("", Linha(n, t(0)))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub AbrirTituloDaGrade(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        n.Abrir(pagina)
        Pesquisar(n, t)
        Clicar(n, t(0))
        Assert.Equal("150,5000", n.Valor("edtRecVlrTotalRecebido"))
        Assert.Equal("10/03/2031", n.Valor("edtRecDtVencimento"))
        Assert.Equal(t(2), n.Valor("lstfuncodigo"))
        Assert.False(n.Desabilitado("btnAlterar"))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub AlterarTitulo(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        n.Abrir(pagina & "?MOVCodigo=" & t(0))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtRecVlrTotalRecebido", "175,25", "edtRecDtCancelamento", "20/03/2031")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        n.Abrir(pagina & "?MOVCodigo=" & t(0))
        Assert.Equal("175,2500", n.Valor("edtRecVlrTotalRecebido"))
        Assert.Equal("20/03/2031", n.Valor("edtRecDtCancelamento"))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub ExcluirTitulo(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        n.Abrir(pagina & "?MOVCodigo=" & t(0))
        Assert.Equal("", n.Valor("edtRecVlrTotalRecebido"))
    End Sub

    <Fact>
    Public Sub SalvarSemContaAvisaENaoGrava()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("CadAReceber.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtRecDtVencimento", "10/03/2031", "edtRecVlrTotalRecebido", "150,50")
        Assert.Contains("Conta", n.Alertas().Single())
        Assert.DoesNotContain("O Registro foi Incluído com sucesso!", n.Html)
    End Sub

    <Fact>
    Public Sub BaixarTituloMostraPago()
        Dim n As New Navegador
        Dim t = NovoTitulo(n, "CadAReceber.aspx")
        n.Abrir("baixatitulo.aspx")
        n.Enviar("Button1", "lsttipomovimento", "1", "lstPesConta", t(1))
        n.Enviar("btnalterargrid")
        Dim campo = Function(id As String) Regex.Match(n.Html, "name=""([^""]*" & id & ")""").Groups(1).Value
        n.Enviar("btnSalvarGrid", campo("edtgriddtpag"), "11/03/2031", campo("edtgriddtconc"), "12/03/2031", campo("lstgriddtpag"), "S")
        Assert.Contains("TODOS OS TITULOS COM DATA PAGAMENTO E DATA CONCILIAÇÃO FORAM BAIXADOS COM SUCESSO!", n.Alertas())
        Assert.Matches("11/03/2031.*12/03/2031.*>S<", Linha(n, t(0)))
        n.Enviar("btnalterargrid")
        Assert.False(n.Desabilitado(campo("edtgriddtpag")))
        n.Abrir("CadAReceber.aspx?MOVCodigo=" & t(0))
        Assert.Equal("S", n.Valor("lstRecFlagBaixa"))
    End Sub

    ' Posts the current form as multipart/form-data, as a browser sends a file upload, through the Navegador's own
    ' client (its sign-in cookie) and its form values.
    Private Shared Sub EnviarArquivo(ByVal n As Navegador, ByVal botao As String, ByVal arquivo As String, ByVal conteudo As String, ParamArray campos() As String)
        Dim privado = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim valores = CType(GetType(Navegador).GetMethod("ValoresDoFormulario", privado).Invoke(n, {False}), Dictionary(Of String, String))
        valores(botao) = botao
        For i = 0 To campos.Length - 1 Step 2
            valores(campos(i)) = campos(i + 1)
        Next
        Dim corpo As New MultipartFormDataContent
        For Each v In valores
            corpo.Add(New StringContent(v.Value), v.Key)
        Next
        corpo.Add(New ByteArrayContent(Text.Encoding.UTF8.GetBytes(conteudo)), "filUpload", arquivo)
        Dim acao = WebUtility.HtmlDecode(Regex.Match(n.Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim resposta = CType(GetType(Navegador).GetField("cliente", privado).GetValue(n), HttpClient).PostAsync(New Uri(n.Url, acao), corpo).Result
        n.Url = resposta.RequestMessage.RequestUri
        n.Html = resposta.Content.ReadAsStringAsync().Result
    End Sub

    ' A new receivable, its Digitalizar button and the upload of nota.txt described "Nota fiscal"; returns the movement.
    Private Shared Function NovoArquivo(ByVal n As Navegador) As String
        Dim m = NovoTitulo(n, "CadAReceber.aspx")(0)
        n.Enviar("btndigitalizar")
        EnviarArquivo(n, "btnArmazenar", "nota.txt", "Nota " & m, "edtOpeCaminho", "nota.txt", "edtExtensao", "txt", "edtdescricao", "Nota fiscal")
        Return m
    End Function

    <Fact>
    Public Sub ArmazenarListarEAbrirArquivo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        Assert.Contains("Arquivo nota.txt Salvo com sucesso !!!", n.Alertas())
        Assert.Contains(">Nota fiscal<", Linha(n, m & "/nota.txt"))
        Assert.Equal("Nota " & m, n.Abrir(n.Valor("edtPathPreview")))
    End Sub

    <Fact>
    Public Sub AlterarDescricaoDoArquivo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        Clicar(n, m & "/nota.txt")
        n.Enviar("btnAlterar")
        n.Enviar("btnArmazenar", "edtdescricao", "Recibo")
        Assert.Contains("Alterações realizadas com sucesso !!!", n.Alertas())
        Assert.Contains(">Recibo<", Linha(n, m & "/nota.txt"))
    End Sub

    <Fact>
    Public Sub ExcluirArquivo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        Clicar(n, m & "/nota.txt")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.Equal("", Linha(n, m & "/nota.txt"))
    End Sub

    <Fact>
    Public Sub VoltarDaDigitalizacaoAoTitulo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        n.Enviar("btnvoltar")
        Assert.Equal("/cadareceber.aspx?movcodigo=" & m, n.Url.PathAndQuery)
        Assert.Equal("150,5000", n.Valor("edtRecVlrTotalRecebido"))
    End Sub
End Class
