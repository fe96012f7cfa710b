' Students, their addresses, enrolment and its charge, documents page; employees and their addresses.
Public Class PessoasTests
    ' Rows of other areas (course, class, bank account, salesperson) go straight into MariaDB; returns what it prints.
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

    Private Shared Function Nome(ByVal prefixo As String) As String
        Return prefixo & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Shared Function Rotulo(ByVal n As Navegador, ByVal id As String) As String
        Return Regex.Match(n.Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    ' Clicks the grid link of the row holding the given text.
    Private Shared Sub Escolher(ByVal n As Navegador, ByVal texto As String)
        Dim linha = Regex.Match(n.Html, "<tr[^>]*>(?:(?!</tr>).)*>" & Regex.Escape(texto) & "<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
        n.Evento(Regex.Match(linha, "__doPostBack\(&#39;([^&]+)&#39;").Groups(1).Value)
    End Sub

    ' A student saved through cadaluno; returns its code.
    Private Shared Function NovoAluno(ByVal n As Navegador, ByVal aluno As String) As String
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtAluNome", aluno, "edtAluDataNasc", "03/05/2001", "edtAluCPF", "111", "edtAluRG", "222")
        Return Rotulo(n, "lblAluCodigo")
    End Function

    ' Course, class, bank account, salesperson and student for an enrolment: their codes in that order.
    Private Shared Function Matricula() As String()
        Dim s = Guid.NewGuid().ToString("N").Substring(0, 8)
        Return Sql("INSERT INTO curso (CurDescricao) VALUES ('Curso " & s & "'); SET @c = LAST_INSERT_ID();" &
            "INSERT INTO turma (CurCodigo, TurDescricao) VALUES (@c, 'Turma " & s & "'); SET @t = LAST_INSERT_ID();" &
            "INSERT INTO banco (BcnDescricao) VALUES ('Banco " & s & "');" &
            "INSERT INTO agencia (AgeDescricao, BcnCodigo) VALUES ('Ag', LAST_INSERT_ID());" &
            "INSERT INTO contabanco (CbcDescricao, AgeCodigo, TcoCodigo) VALUES ('Conta', LAST_INSERT_ID(), 1); SET @k = LAST_INSERT_ID();" &
            "INSERT INTO cadastro (AluNome, TcadCodigo) VALUES ('Vendedor " & s & "', 2); SET @v = LAST_INSERT_ID();" &
            "INSERT INTO cadastro (AluNome, TcadCodigo) VALUES ('Aluno " & s & "', 1);" &
            "SELECT CONCAT_WS(' ', @c, @t, @k, @v, LAST_INSERT_ID());").Split(" "c)
    End Function

    ' Enrols student m(4) through cadalututurma with the given value; returns the page.
    Private Shared Function Matricular(ByVal m As String()) As Navegador
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("cadalututurma.aspx?alucodigo=" & m(4))
        n.Enviar("btnIncluir")
        n.Evento("lstCurDescricao", "", "lstCurDescricao", m(0))
        n.Enviar("btnSalvar", "lstTurCodigo", m(1), "lstFunCodigo", m(3), "lstFpgCodigo", "1", "lstConta", m(2),
                 "edtRecVlrTotalRecebido", "150,50", "edtRecDtVencimento", "10/02/2025")
        Return n
    End Function

    <Fact>
    Public Sub AlunoIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        Dim aluno = Nome("Aluno"), codigo = NovoAluno(n, aluno)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtAluRG", "333")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        n.Abrir("cadaluno.aspx?aluCodigo=" & codigo)
        Assert.Equal(aluno, n.Valor("edtAluNome"))
        Assert.Equal("333", n.Valor("edtAluRG"))
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        n.Abrir("cadaluno.aspx?aluCodigo=" & codigo)
        Assert.Contains("Cliente Não Encontrado", n.Alertas())
    End Sub

    <Fact>
    Public Sub AlunoSemCampoObrigatorioAvisaENaoGrava()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnIncluir")
        Dim aluno = Nome("Aluno")
        n.Enviar("btnSalvar", "edtAluNome", aluno, "edtAluDataNasc", "03/05/2001", "edtAluCPF", "111")
        Assert.Contains("Atenção! Verifique o(s) seguinte(s) campo(s): " & vbLf & "RG do Aluno ou Responsável " & vbLf, n.Alertas())
        Assert.Equal("0", Sql("SELECT COUNT(*) FROM cadastro WHERE AluNome = '" & aluno & "'"))
    End Sub

    <Fact>
    Public Sub AlunoPesquisarPorNomeCursoETurma()
        Dim m = Matricula(), n = Matricular(m)
        Dim aluno = Sql("SELECT AluNome FROM cadastro WHERE AluCodigo = " & m(4))
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnPesquisar")
        n.Evento("lstCurso", "", "lstCurso", m(0))
        n.Enviar("btnLocalizar", "edtPesqCliNome", aluno.Substring(6), "lstturma", m(1))
        Escolher(n, aluno)
        Assert.Equal(m(4), Rotulo(n, "lblAluCodigo"))
        Assert.Equal(aluno, n.Valor("edtAluNome"))
    End Sub

    <Fact>
    Public Sub AlunoBotoesLevamOCodigo()
        Dim n As New Navegador
        n.Entrar()
        Dim codigo = NovoAluno(n, Nome("Aluno"))
        For Each par In {({"btnEndereco", "cadEnderecoAluno.aspx", "LBLALUCODIGO"}), ({"btnMatricula", "cadalututurma.aspx", "lblalucodigo"}),
                         ({"btnPagamento", "cadrecboleto.aspx", "lblalucodigo"}), ({"btnDigitalizar", "caddigialuno.aspx", "LBLALUCODIGO"})}
            n.Abrir("cadaluno.aspx?aluCodigo=" & codigo)
            n.Enviar(par(0))
            Assert.Equal("/" & par(1) & "?alucodigo=" & codigo, n.Url.PathAndQuery)
            If par(0) <> "btnDigitalizar" Then Assert.Equal(codigo, Rotulo(n, par(2)))
        Next
    End Sub

    <Fact>
    Public Sub EnderecoAlunoIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        Dim codigo = NovoAluno(n, Nome("Aluno")), rua = Nome("Rua")
        n.Abrir("cadEnderecoAluno.aspx?alucodigo=" & codigo)
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtEndCEP", "01000-000", "edtEndRua", rua, "edtEndCidade", "São Paulo")
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Escolher(n, rua)
        Assert.Equal("São Paulo", n.Valor("edtEndCidade"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtEndRua", rua & " B")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Escolher(n, rua & " B")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain(rua, n.Html)
    End Sub

    <Fact>
    Public Sub MatriculaComCobrancaAlterarExcluir()
        Dim m = Matricula(), n = Matricular(m)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Assert.Matches("<td>Turma [^<]*</td><td>150,50</td><td>10/02/2025</td><td>N</td>", n.Html)
        Escolher(n, "150,50")
        Assert.Equal(m(1), n.Valor("lstTurCodigo"))
        Assert.Equal(m(2), n.Valor("lstConta"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtRecVlrTotalRecebido", "200,00")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Escolher(n, "200,00")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain("200,00", n.Html)
        Assert.Equal("0 0", Sql("SELECT CONCAT(COUNT(*), ' ', (SELECT COUNT(*) FROM movimento m JOIN areceber r USING (MovCodigo) WHERE m.FunCodigo = " & m(3) & ")) FROM alunoturma WHERE AluCodigo = " & m(4)))
    End Sub

    <Fact>
    Public Sub CobrancaAlterarERegistrarPagamento()
        Dim m = Matricula(), n = Matricular(m)
        n.Enviar("btnPagamento")
        Escolher(n, "150,50")
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "lblpgtefetuado", "S", "lbldtpag", "11/02/2025", "edtRecVlrTotalRecebido", "160,00")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Matches("<td>160,00</td><td>10/02/2025</td><td>S</td>", n.Html)
        Escolher(n, "160,00")
        Assert.Equal("11/02/2025", n.Valor("lbldtpag"))
        Assert.Contains("Pagamento já efetuado.", n.Html)
    End Sub

    <Fact>
    Public Sub DocumentosDoAlunoMudamOEstadoDosBotoes()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("caddigialuno.aspx?alucodigo=1")
        n.Enviar("btnIncluir")
        Assert.True(n.Desabilitado("btnIncluir") AndAlso n.Desabilitado("btnAluno"))
        Assert.False(n.Desabilitado("btnSalvar"))
        n.Enviar("btnExcluir")
        Assert.True(n.Desabilitado("edtEndObs") AndAlso n.Desabilitado("btnSalvar") AndAlso n.Desabilitado("btnEndereco"))
        Assert.False(n.Desabilitado("btnIncluir") OrElse n.Desabilitado("btnAluno"))
        n.Enviar("btnCancelar")
        Assert.False(n.Desabilitado("edtEndObs"))
    End Sub

    <Fact>
    Public Sub FuncionarioIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("CadFuncionario.aspx")
        n.Enviar("btnIncluir")
        Dim func = Nome("Func")
        n.Enviar("btnSalvar", "edtAluNome", func, "edtFunFuncao", "Vendedor", "edtFunDataAdmissao", "02/03/2024")
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Escolher(n, func)
        Assert.Equal("02/03/2024", n.Valor("edtFunDataAdmissao"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtFunFuncao", "Gerente")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Matches(Regex.Escape(func) & "</td><td>[^<]*</td><td>Gerente<", n.Html)
        Escolher(n, func)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain(func, n.Html)
    End Sub

    <Fact>
    Public Sub EnderecoFuncionarioIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("CadFuncionario.aspx")
        n.Enviar("btnIncluir")
        Dim func = Nome("Func"), rua = Nome("Rua")
        n.Enviar("btnSalvar", "edtAluNome", func)
        Dim codigo = Rotulo(n, "lblalucodigo")
        n.Enviar("btnEndereco")
        Assert.Equal(codigo, Rotulo(n, "LBLALUCODIGO"))
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtEndCEP", "02000-000", "edtEndRua", rua)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Escolher(n, rua)
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtEndCidade", "Campinas")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Contains("<td>Campinas</td>", n.Html)
        Escolher(n, rua)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain(rua, n.Html)
    End Sub
End Class
