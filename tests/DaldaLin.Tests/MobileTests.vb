Public Class MobileTests
    Private Shared Function Entrar() As Navegador
        Dim navegador As New Navegador("http://127.0.0.1:8081/")
        navegador.Abrir("index.aspx")
        navegador.Enviar("cmdLogin", "edtLogin", "admin", "edtSenha", "ADMIN")
        Return navegador
    End Function

    <Fact>
    Public Sub EntrarMostraOMenuComONome()
        Dim navegador As Navegador = Entrar()
        Assert.Contains(":: ADMIN", navegador.Html)
        Assert.Contains("Balancete anual", navegador.Html)
        Assert.DoesNotContain("name=""edtLogin""", navegador.Html)
    End Sub

    <Fact>
    Public Sub SenhaErradaOuCampoVazioNaoEntra()
        Dim navegador As New Navegador("http://127.0.0.1:8081/")
        navegador.Abrir("index.aspx")
        navegador.Enviar("cmdLogin", "edtLogin", "ADMIN", "edtSenha", "errada")
        Assert.Contains("Dados Incorretos !!", navegador.Html)
        navegador.Enviar("cmdLogin", "edtLogin", "ADMIN", "edtSenha", "")
        Assert.Contains("Digite seu Login e Senha para ter acesso!!!", navegador.Html)
        Assert.Contains("name=""edtLogin""", navegador.Html)
    End Sub

    <Fact>
    Public Sub BalanceteAnualEVoltar()
        Dim navegador As Navegador = Entrar()
        navegador.Evento("lstMenuPrincipal", "1")
        navegador.Enviar("btnpesquisar", "edtano", "2024", "edtconta", "0")
        Assert.Contains("<td>Dez</td>", navegador.Html)
        navegador.Enviar("Command2")
        Assert.Contains(":: ADMIN", navegador.Html)
    End Sub
End Class
