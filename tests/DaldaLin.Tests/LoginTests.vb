''' <summary>
''' Three sign-in tests drive Navegador against the main site: an anonymous GET of Principal.aspx
''' must land on the login form, the default ADMIN credentials must reach principal.aspx and keep
''' access on a later GET through the stored cookies, and a wrong password shows an error in the
''' page while an empty one raises an alert and stays on Login.aspx.
''' </summary>
Public Class LoginTests
    <Fact>
    Public Sub PaginaProtegidaLevaAoLogin()
        Dim navegador As New Navegador
        navegador.Abrir("Principal.aspx")
        Assert.Contains("Login.aspx", navegador.Url.AbsolutePath)
        Assert.Contains("name=""edtusuario""", navegador.Html)
    End Sub

    <Fact>
    Public Sub EntrarLevaAPrincipalComOTicket()
        Dim navegador As New Navegador
        navegador.Entrar()
        Assert.EndsWith("principal.aspx", navegador.Url.AbsolutePath.ToLower())
        navegador.Abrir("Principal.aspx")
        Assert.Contains("lblstatus", navegador.Html)
    End Sub

    <Fact>
    Public Sub SenhaErradaOuCampoVazioNaoEntra()
        Dim navegador As New Navegador
        navegador.Entrar("ADMIN", "errada")
        Assert.Contains(">>> NOME DO USUÁRIO OU SENHA INCORRETO(S)! <<<", navegador.Html)
        navegador.Entrar("ADMIN", "")
        Assert.Contains("Preencha o campo Usuário e o campo Senha ! ", navegador.Alertas())
        Assert.Contains("Login.aspx", navegador.Url.AbsolutePath)
    End Sub
End Class
