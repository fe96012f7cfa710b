' Receivables (CadAReceber.aspx), payables (cadapagar.aspx), write-off (baixatitulo.aspx) and the scanned documents
' of a movement (Digitalizar.aspx).
Public Class FinanceiroTests
    ''' <summary>
    ''' Runs once per page, and each case names the label where that page shows the new code. The
    ''' pattern needs that label to hold only digits, e.g. id="lblreccodigo"&gt;42&lt;.
    ''' </summary>
    <Theory, InlineData("CadAReceber.aspx", "lblreccodigo"), InlineData("cadapagar.aspx", "lblpagcodigo")>
    Public Sub IncluirTitulo(ByVal pagina As String, ByVal codigo As String)
        Dim n As New Navegador
        ' In the tests below, t(0) is used as the movement code, t(1) as the value for
        ' lstPesConta, and t(2) as the employee expected in lstfuncodigo.
        Dim t = NovoTitulo(n, pagina)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Assert.Matches("id=""" & codigo & """[^>]*>[0-9]+<", n.Html)
        Assert.Matches("^[0-9]+$", t(0))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub PesquisarTitulo(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        Pesquisar(n, t(1))
        ' The title's row must show the due date 10/03/2031, the value 150,50 and the flag N, in
        ' that order.
        Assert.Matches("10/03/2031.*150,50.*>N<", Linha(n, t(0)))
        ' The "<" operator with 100 asks for titles below 100, so the 150,50 title must drop out
        ' of the grid.
        n.Enviar("Button1", "lstPesConta", t(1), "lsttipovalor", "<", "edtPEsValor", "100")
        Assert.Equal("", Linha(n, t(0)))
        Dim outra = Unico("Titulo ")
        ' A new description under classification 1 gives lstPesDescricao a second choice, so the
        ' description filter can be seen to exclude.
        Incluir(n, "CadDescricaoTitulo.aspx", "edtTicDescricao", outra, "lstClsCodigo", "1")
        Dim codigoOutra = Codigo(n, outra)
        n.Abrir(pagina)
        n.Enviar("btnPesquisar")
        ' The list is posted as its own event target with value 1, as its AutoPostBack would be,
        ' so the page refills lstPesDescricao.
        n.Evento("lstPesClassificacao", "", "lstPesClassificacao", "1")
        ' The tempered (?:(?!</select>).)* stops the match at the end of the lstPesDescricao
        ' select, so the new description must be one of its own options and not some later list's.
        Assert.Matches("(?s)id=""lstPesDescricao"">(?:(?!</select>).)*value=""" & codigoOutra & """>" & outra & "<", n.Html)
        n.Enviar("Button1", "lstPesConta", t(1), "lstPesDescricao", "1")
        Assert.Matches("10/03/2031.*150,50.*>N<", Linha(n, t(0)))
        ' The title matches description 1 but not the new one, so this filter must empty its row.
        n.Enviar("Button1", "lstPesConta", t(1), "lstPesDescricao", codigoOutra)
        Assert.Equal("", Linha(n, t(0)))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub AbrirTituloDaGrade(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        n.Abrir(pagina)
        Pesquisar(n, t(1))
        Clicar(n, t(0))
        ' Money reads back with four decimals: 150,50 becomes 150,5000.
        Assert.Equal("150,5000", n.Valor("edtRecVlrTotalRecebido"))
        Assert.Equal("10/03/2031", n.Valor("edtRecDtVencimento"))
        Assert.Equal(t(2), n.Valor("lstfuncodigo"))
        Assert.False(n.Desabilitado("btnAlterar"))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub AlterarTitulo(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        n.Enviar("btnAlterar")
        ' The cancellation date is saved in its own edit, and the page is then reopened by code,
        ' so the second edit starts from stored data.
        n.Enviar("btnSalvar", "edtRecDtCancelamento", "20/03/2031")
        n.Abrir(pagina & "?MOVCodigo=" & t(0))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtRecVlrTotalRecebido", "175,25")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        n.Abrir(pagina & "?MOVCodigo=" & t(0))
        Assert.Equal("175,2500", n.Valor("edtRecVlrTotalRecebido"))
        ' Both edits must persist: the later save of the value must not lose the earlier
        ' cancellation date.
        Assert.Equal("20/03/2031", n.Valor("edtRecDtCancelamento"))
    End Sub

    <Theory, InlineData("CadAReceber.aspx"), InlineData("cadapagar.aspx")>
    Public Sub ExcluirTitulo(ByVal pagina As String)
        Dim n As New Navegador
        Dim t = NovoTitulo(n, pagina)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        n.Abrir(pagina & "?MOVCodigo=" & t(0))
        ' Valor gives Nothing for an input that is not on the page, so an empty string means the
        ' field is present but blank once the title is gone.
        Assert.Equal("", n.Valor("edtRecVlrTotalRecebido"))
    End Sub

    <Fact>
    Public Sub SalvarSemContaAvisaENaoGrava()
        Dim n As New Navegador
        ' No NovoTitulo runs here, so the test signs in itself.
        n.Entrar()
        n.Abrir("CadAReceber.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtRecDtVencimento", "10/03/2031", "edtRecVlrTotalRecebido", "150,50")
        ' No account is chosen. Single fails unless there is exactly one alert, and that alert
        ' must name Conta.
        Assert.Contains("Conta", n.Alertas().Single())
        ' This checks the whole page, not just the alerts, so the success text must appear
        ' nowhere.
        Assert.DoesNotContain("O Registro foi Incluído com sucesso!", n.Html)
    End Sub

    <Fact>
    Public Sub BaixarTituloMostraPago()
        Dim n As New Navegador
        Dim t = NovoTitulo(n, "CadAReceber.aspx")
        n.Abrir("baixatitulo.aspx")
        n.Enviar("Button1", "lsttipomovimento", "1", "lstPesConta", t(1))
        ' btnalterargrid puts the grid rows into edit mode, where each input's name carries a
        ' generated prefix.
        n.Enviar("btnalterargrid")
        ' campo finds the full name that ends in the given id. It reads n.Html on each call, so it
        ' always sees the latest page.
        Dim campo = Function(id As String) Regex.Match(n.Html, "name=""([^""]*" & id & ")""").Groups(1).Value
        ' 31/02/2031 is not a real date, so nothing is saved, and the alert lists the title's code
        ' between line feeds.
        n.Enviar("btnSalvarGrid", campo("edtgriddtpag"), "31/02/2031", campo("edtgriddtconc"), "12/03/2031")
        Assert.Contains("Verifique os seguintes : " & vbLf & t(0) & vbLf, n.Alertas())
        n.Enviar("btnalterargrid")
        n.Enviar("btnSalvarGrid", campo("edtgriddtpag"), "11/03/2031", campo("edtgriddtconc"), "12/03/2031", campo("lstgriddtpag"), "S")
        Assert.Contains("TODOS OS TITULOS COM DATA PAGAMENTO E DATA CONCILIAÇÃO FORAM BAIXADOS COM SUCESSO!", n.Alertas())
        ' After a valid save with flag S, the row shows the payment date, the conciliation date
        ' and S.
        Assert.Matches("11/03/2031.*12/03/2031.*>S<", Linha(n, t(0)))
        n.Enviar("btnalterargrid")
        Assert.False(n.Desabilitado(campo("edtgriddtpag")))
        n.Abrir("CadAReceber.aspx?MOVCodigo=" & t(0))
        ' The write-off must also show on the receivable's own page.
        Assert.Equal("S", n.Valor("lstRecFlagBaixa"))
    End Sub

    ' A new receivable, its Digitalizar button and the upload of nota.txt described "Nota fiscal"; returns the movement.
    Private Shared Function NovoArquivo(ByVal n As Navegador) As String
        Dim m = NovoTitulo(n, "CadAReceber.aspx")(0)
        ' btndigitalizar leads to the page for the movement's documents. The file body holds the
        ' movement code, so the content read back later can be compared.
        n.Enviar("btndigitalizar")
        n.EnviarArquivo("btnArmazenar", "filUpload", "nota.txt", Text.Encoding.UTF8.GetBytes("Nota " & m), "edtOpeCaminho", "nota.txt", "edtExtensao", "txt", "edtdescricao", "Nota fiscal")
        Return m
    End Function

    <Fact>
    Public Sub ArmazenarListarEAbrirArquivo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        Assert.Contains("Arquivo nota.txt Salvo com sucesso !!!", n.Alertas())
        ' The grid row is found by movement code and file name, and it must show the description.
        Assert.Contains(">Nota fiscal<", Linha(n, m & "/nota.txt"))
        ' edtPathPreview holds a path that Abrir fetches against the site address, and the bytes
        ' served must equal the uploaded text.
        Assert.Equal("Nota " & m, n.Abrir(n.Valor("edtPathPreview")))
        n.Abrir("Digitalizar.aspx?movcodigo=" & m)
        ' The extension field still says txt, but the file is named nota.exe. No row may appear
        ' for it.
        n.EnviarArquivo("btnArmazenar", "filUpload", "nota.exe", Text.Encoding.UTF8.GetBytes("Nota " & m), "edtOpeCaminho", "nota.exe", "edtExtensao", "txt", "edtdescricao", "Nota fiscal")
        Assert.Equal("", Linha(n, m & "/nota.exe"))
    End Sub

    <Fact>
    Public Sub AlterarDescricaoDoArquivo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        Clicar(n, m & "/nota.txt")
        n.Enviar("btnAlterar")
        n.Enviar("btnArmazenar", "edtdescricao", "Recibo")
        Assert.Contains("Alterações realizadas com sucesso !!!", n.Alertas())
        ' The changed description must replace the old one in the same row.
        Assert.Contains(">Recibo<", Linha(n, m & "/nota.txt"))
    End Sub

    <Fact>
    Public Sub ExcluirArquivo()
        Dim n As New Navegador
        Dim m = NovoArquivo(n)
        n.Enviar("btnIncluir")
        Clicar(n, m & "/nota.txt")
        ' While the row is selected, an empty upload with a 101-character description is sent. The
        ' original row must still be there to select and delete afterwards.
        n.EnviarArquivo("btnArmazenar", "filUpload", "nota2.txt", {}, "edtExtensao", "txt", "edtdescricao", New String("x"c, 101))
        n.Abrir("Digitalizar.aspx?movcodigo=" & m)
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
        ' Voltar must lead back to the receivable, with the path and query in lower case, and show
        ' the title's value.
        Assert.Equal("/cadareceber.aspx?movcodigo=" & m, n.Url.PathAndQuery)
        Assert.Equal("150,5000", n.Valor("edtRecVlrTotalRecebido"))
    End Sub
End Class
