' Access control: profiles, users, screen permissions (CadAcesso) and the button flags they give a user.
Public Class AcessoTests
    ' The __doPostBack target of the grid link named texto in the row that shows celula.
    Private Shared Function Link(ByVal n As Navegador, ByVal celula As String, ByVal texto As String) As String
        ' Linha narrows the search to the row showing celula, so the link found belongs to that
        ' row and not to the first link with this text on the page. If no row matches, both calls
        ' give "".
        Return Alvo(Linha(n, celula), texto)
    End Function

    Private Shared Function Alvo(ByVal html As String, ByVal texto As String) As String
        ' The quotes in the rendered __doPostBack call are HTML-encoded as &#39;, and the second
        ' argument must be empty. Group 1 is the control name that the link posts back. When
        ' nothing matches, it is "", which the last assert of the user test relies on.
        Return Regex.Match(html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & texto).Groups(1).Value
    End Function

    Private Shared Sub IncluirPerfil(ByVal n As Navegador, ByVal codigo As String)
        Incluir(n, "CadAcessoPerfil.aspx", "edtPerCodigo", codigo, "edtPerDescricao", "Perfil " & codigo)
    End Sub

    Private Shared Sub IncluirUsuario(ByVal n As Navegador, ByVal login As String, ByVal perfil As String)
        ' The password "s&" & login is what later tests sign in with, and what the user test
        ' checks never shows in the page.
        Incluir(n, "CadAcessoUsuario.aspx", "edtUsuLogin", login, "edtUsuNome", "Nome " & login, "edtNewSenha", "s&" & login, "lstPerCodigo", perfil)
    End Sub

    ' On CadAcesso: shows the profile's screens of module ACE, then edits the row of tela with the five flags.
    Private Shared Sub EditarTela(ByVal n As Navegador, ByVal perfil As String, ByVal tela As String, ByVal flags As String)
        n.Abrir("CadAcesso.aspx")
        ' Choosing the profile posts back, so the grid then lists that profile's screens.
        n.Evento("lstperfil", "", "lstperfil", perfil)
        n.Evento(Link(n, tela, "Editar"))
        Dim campos As New List(Of String)
        For i As Integer = 1 To 5
            ' Only the suffix lstSimNao1 to lstSimNao5 of each flag field's name is known, so the
            ' full posted name is read from the page. Each name is paired with its flag: for
            ' "TFTFT", lstSimNao2 gets "F".
            campos.Add(Regex.Match(n.Html, "name=""([^""]*lstSimNao" & i & ")""").Groups(1).Value)
            campos.Add(flags(i - 1))
        Next
        ' With no button and __EVENTTARGET set to the Gravar link's target, the post acts as a
        ' click on Gravar. flags needs at least five characters.
        n.Enviar(Nothing, campos.Concat({"__EVENTTARGET", Alvo(n.Html, "Gravar"), "__EVENTARGUMENT", ""}).ToArray())
    End Sub

    ' The flags shown in the grid row of tela, e.g. "TFTTT".
    Private Shared Function Flags(ByVal n As Navegador, ByVal tela As String) As String
        ' Each T or F cell of the row is joined in order. A missing row gives "".
        Return String.Concat(Regex.Matches(Linha(n, tela), "<td>\s*([TF])\s*</td>").Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub PerfilIncluiAbreAlteraEExclui()
        Dim n As New Navegador, codigo As String = Unico()
        n.Entrar()
        IncluirPerfil(n, codigo)
        ' The grid is shown first, so the new profile's Selecionar link can be found.
        n.Evento("lnkDgConsulta")
        n.Evento(Link(n, codigo, "Selecionar"))
        Assert.Equal("Perfil " & codigo, n.Valor("edtPerDescricao"))
        ' The opened record is read-only until Alterar, so Salvar alone would not carry the new
        ' description.
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtPerDescricao", "Alterado " & codigo)
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Contains("Alterado " & codigo, n.Html)
        n.Evento(Link(n, codigo, "Selecionar"))
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        ' codigo is unique, so its absence anywhere in the page means the row is gone.
        Assert.DoesNotContain(codigo, n.Html)
    End Sub

    <Fact>
    Public Sub UsuarioIncluiRecusaLoginRepetidoAlteraEExclui()
        Dim n As New Navegador, codigo As String = Unico(), login As String = Unico("u")
        n.Entrar()
        IncluirPerfil(n, codigo)
        n.Abrir("CadAcessoUsuario.aspx")
        n.Enviar("btnIncluir")
        ' Typing an existing login posts back at once. The page alerts and empties the field
        ' before any save.
        n.Evento("edtUsuLogin", "", "edtUsuLogin", "ADMIN")
        Assert.Contains("Login de usuário 'ADMIN' já cadastrado no sistema ! Informe outro !", n.Alertas())
        Assert.Equal("", n.Valor("edtUsuLogin"))
        IncluirUsuario(n, login, codigo)
        n.Evento("lnkDgConsulta")
        n.Evento(Link(n, login, "Selecionar"))
        ' The password must appear neither in the decoded HTML nor in the base64-decoded view
        ' state.
        Assert.DoesNotContain("s&" & login, WebUtility.HtmlDecode(n.Html) & Text.Encoding.UTF8.GetString(Convert.FromBase64String(n.Valor("__VIEWSTATE"))))
        Assert.Equal(codigo, n.Valor("lstPerCodigo"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtUsuNome", "Outro " & login)
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Contains("Outro " & login, n.Html)
        ' A second Navegador signs in separately as the new user, whose successful login lands on
        ' principal.aspx.
        Dim usuario As New Navegador
        usuario.Entrar(login, "s&" & login)
        Assert.EndsWith("principal.aspx", usuario.Url.AbsolutePath.ToLower())
        n.Evento(Link(n, login, "Selecionar"))
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.Equal("", Link(n, login, "Selecionar"))
    End Sub

    <Fact>
    Public Sub PermissoesIncluiTelasPermiteTodasEAlteraUmaTela()
        Dim n As New Navegador, codigo As String = Unico()
        n.Entrar()
        IncluirPerfil(n, codigo)
        n.Abrir("CadAcesso.aspx")
        Assert.Contains("id=""lblusuariologado"">ADMIN<", n.Html)
        Assert.Contains("id=""lblperfillogado"">GESTOR<", n.Html)
        ' The signed-in GESTOR profile is shown by default, with every flag on.
        Assert.Equal("TTTTT", Flags(n, "cadacessoperfil"))
        n.Evento("lstperfil", "", "lstperfil", codigo)
        ' The new profile has no screens yet, so the row is absent.
        Assert.Equal("", Flags(n, "cadacessoperfil"))
        n.Evento("chkIncluirTelas", "", "chkIncluirTelas", "on")
        n.Enviar("btnSalvar")
        Assert.Contains("Inclusão realizada com sucesso!", n.Alertas())
        ' Including the screens gives each one all five flags off.
        Assert.Equal("FFFFF", Flags(n, "cadacessousuario"))
        n.Evento("chkPermitirTodas", "", "chkPermitirTodas", "on")
        n.Enviar("btnSalvar")
        Assert.Contains("Alteração realizada com sucesso!", n.Alertas())
        Assert.Equal("TTTTT", Flags(n, "cadacessousuario"))
        ' Only the edited screen changes; the check on cadacessoperfil shows the other rows stay
        ' as they were.
        EditarTela(n, codigo, "cadacessousuario", "TFTFT")
        Assert.Equal("TFTFT", Flags(n, "cadacessousuario"))
        Assert.Equal("TTTTT", Flags(n, "cadacessoperfil"))
        n.Abrir("CadAcesso.aspx")
        n.Evento("lstperfil", "", "lstperfil", "")
        n.Evento("chkIncluirTelas", "", "chkIncluirTelas", "on")
        n.Enviar("btnSalvar")
        Assert.Contains("Perfil TODOS não permitido!", n.Alertas())
        Assert.Equal("", Flags(n, "cadacessoperfil"))
    End Sub

    <Fact>
    Public Sub BotaoSegueAPermissaoDoPerfil()
        Dim n As New Navegador, codigo As String = Unico(), login As String = Unico("u")
        n.Entrar()
        IncluirPerfil(n, codigo)
        IncluirUsuario(n, login, codigo)
        n.Abrir("CadAcesso.aspx")
        n.Evento("lstperfil", "", "lstperfil", codigo)
        n.Evento("chkIncluirTelas", "", "chkIncluirTelas", "on")
        n.Enviar("btnSalvar")
        ' The first flag off disables Incluir for users of this profile.
        EditarTela(n, codigo, "cadacessoperfil", "FTTTT")
        Dim usuario As New Navegador
        usuario.Entrar(login, "s&" & login)
        usuario.Abrir("CadAcessoPerfil.aspx")
        Assert.True(usuario.Desabilitado("btnIncluir"))
        EditarTela(n, codigo, "cadacessoperfil", "TTTTT")
        ' Reopening the page, without signing in again, shows the restored flag.
        usuario.Abrir("CadAcessoPerfil.aspx")
        Assert.False(usuario.Desabilitado("btnIncluir"))
    End Sub
End Class
