Public Class LoginTests
    <Fact>
    Public Sub PaginaProtegidaLevaAoLogin()
        Dim navegador As New Navegador
        navegador.Abrir("Principal.aspx")
        Assert.Contains("Login.aspx", navegador.Url.AbsolutePath)
        Assert.Contains("name=""edtusuario""", navegador.Html)
    End Sub
End Class
