' The mobile page (RenvoDex index.aspx on 8081): sign in, account balances, annual balance, Voltar.
Public Class MobileTests
    ''' <summary>
    ''' Uses its own Navegador on port 8081, so its cookies are kept apart from the main site's. The
    ''' login is lower-case admin with the password ADMIN.
    ''' </summary>
    Private Shared Function Entrar() As Navegador
        Dim navegador As New Navegador("http://127.0.0.1:8081/")
        navegador.Abrir("index.aspx")
        navegador.Enviar("cmdLogin", "edtLogin", "admin", "edtSenha", "ADMIN")
        Return navegador
    End Function

    ' Through the DaldaLin pages: a receipt of 150,50 paid on 10/03/2024 on a new account. Returns Dados.NovoTitulo's.
    Private Shared Function ContaComRecebimento() As String()
        ' The due and payment dates fall in March 2024, the month BalanceteAnualEVoltar checks.
        Return NovoTitulo(New Navegador, "CadAReceber.aspx", "lstFpgCodigo", "1", "edtRecDtVencimento", "10/03/2024", "edtRecDtPagamento", "10/03/2024", "lstRecFlagBaixa", "S")
    End Function

    <Fact>
    Public Sub EntrarMostraOMenuComONome()
        Dim navegador As Navegador = Entrar()
        Assert.Contains(":: ADMIN", navegador.Html)
        Assert.Contains("Balancete anual", navegador.Html)
        ' After sign-in the menu shows the user name and the login input is gone.
        Assert.DoesNotContain("name=""edtLogin""", navegador.Html)
    End Sub

    <Fact>
    Public Sub SenhaErradaOuCampoVazioNaoEntra()
        Dim navegador As New Navegador("http://127.0.0.1:8081/")
        navegador.Abrir("index.aspx")
        ' Signs in by hand so that bad credentials can be tried. The second attempt posts the page
        ' that the failed one returned.
        navegador.Enviar("cmdLogin", "edtLogin", "ADMIN", "edtSenha", "errada")
        Assert.Contains("Dados Incorretos !!", navegador.Html)
        navegador.Enviar("cmdLogin", "edtLogin", "ADMIN", "edtSenha", "")
        Assert.Contains("Digite seu Login e Senha para ter acesso!!!", navegador.Html)
        Assert.Contains("name=""edtLogin""", navegador.Html)
    End Sub

    <Fact>
    Public Sub SaldoDasContasEVoltar()
        ' Element 3 of the result must appear three times in the balance row, as bank, agency and
        ' account.
        Dim s = ContaComRecebimento()(3)
        Dim navegador As Navegador = Entrar()
        ' The menu index goes in __EVENTARGUMENT: 0 opens the account balances and 1 the annual
        ' balance.
        navegador.Evento("lstMenuPrincipal", "0")
        Assert.Contains("<td>Banco " & s & " Ag " & s & " Conta " & s & "</td><td>150,50</td>", navegador.Html)
        navegador.Enviar("btnvoltarprincipal")
        Assert.Contains(":: ADMIN", navegador.Html)
    End Sub

    <Fact>
    Public Sub BalanceteAnualEVoltar()
        Dim cbc = ContaComRecebimento()(1)
        Dim navegador As Navegador = Entrar()
        navegador.Evento("lstMenuPrincipal", "1")
        navegador.Enviar("btnpesquisar", "edtano", "2024", "edtconta", cbc)
        ' March holds the 150,50. The last column still carries 150,50 in December, a month with
        ' no movement of its own.
        Assert.Contains("<td>Mar</td><td>150,50</td><td>0,00</td><td>150,50</td>", navegador.Html)
        Assert.Contains("<td>Dez</td><td>0,00</td><td>0,00</td><td>150,50</td>", navegador.Html)
        navegador.Enviar("Command2")
        navegador.Evento("lstMenuPrincipal", "1")
        ' Command2 leaves the result, and after the menu reopens the annual balance, Command1
        ' returns to the menu.
        navegador.Enviar("Command1")
        Assert.Contains(":: ADMIN", navegador.Html)
    End Sub
End Class
