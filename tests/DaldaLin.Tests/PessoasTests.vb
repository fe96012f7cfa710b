' Students, their addresses, enrolment and its charge, documents page; employees and their addresses.
Public Class PessoasTests
    <Fact>
    Public Sub AlunoIncluirAlterarExcluir()
        Dim n As New Navegador, aluno = Unico("Aluno ")
        n.Entrar()
        Dim codigo = NovoAluno(n, aluno)
        n.Enviar("btnAlterar")
        ' Only the RG changes, so reopening by code must show the old name next to the new RG.
        n.Enviar("btnSalvar", "edtAluRG", "333")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        n.Abrir("cadaluno.aspx?aluCodigo=" & codigo)
        Assert.Equal(aluno, n.Valor("edtAluNome"))
        Assert.Equal("333", n.Valor("edtAluRG"))
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        n.Abrir("cadaluno.aspx?aluCodigo=" & codigo)
        ' Opening a deleted student by code must alert that it was not found.
        Assert.Contains("Cliente Não Encontrado", n.Alertas())
        n.Abrir("cadaluno.aspx?aluCodigo=1<2")
        ' A code containing < must come back HTML-encoded in the label, not written raw into the
        ' page.
        Assert.Equal("1&lt;2", Rotulo(n, "lblAluCodigo"))
    End Sub

    <Fact>
    Public Sub AlunoSemCampoObrigatorioAvisaENaoGrava()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnIncluir")
        Dim aluno = Unico("Aluno ")
        ' Name, birth date and CPF are given but no RG, so the alert lists only the RG line
        ' between line feeds.
        n.Enviar("btnSalvar", "edtAluNome", aluno, "edtAluDataNasc", "03/05/2001", "edtAluCPF", "111")
        Assert.Contains("Atenção! Verifique o(s) seguinte(s) campo(s): " & vbLf & "RG do Aluno ou Responsável " & vbLf, n.Alertas())
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnPesquisar")
        n.Enviar("btnLocalizar", "edtPesqCliNome", aluno)
        ' Searching by the name must then find no row, which proves nothing was saved.
        Assert.Equal("", Linha(n, aluno))
    End Sub

    <Fact>
    Public Sub AlunoPesquisarPorNomeCursoETurma()
        ' Going by its use here, m(0) is the course, m(1) the class, m(2) the account, m(4) the
        ' student code, and m(5) the suffix after "Aluno " and "Turma ".
        Dim n As New Navegador, m = Matricular(n)
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnPesquisar")
        ' Choosing the course raises the postback that fills lstturma before the search sends it.
        n.Evento("lstCurso", "", "lstCurso", m(0))
        n.Enviar("btnLocalizar", "edtPesqCliNome", m(5), "lstturma", m(1))
        Clicar(n, "Aluno " & m(5))
        Assert.Equal(m(4), Rotulo(n, "lblAluCodigo"))
        Assert.Equal("Aluno " & m(5), n.Valor("edtAluNome"))
    End Sub

    <Fact>
    Public Sub AlunoBotoesLevamOCodigo()
        Dim n As New Navegador
        n.Entrar()
        Dim codigo = NovoAluno(n, Unico("Aluno "))
        ' Each triple holds a button, the page it must open, and the name of that page's code
        ' label, with the page's own casing.
        For Each par In {({"btnEndereco", "cadEnderecoAluno.aspx", "LBLALUCODIGO"}), ({"btnMatricula", "cadalututurma.aspx", "lblalucodigo"}),
                         ({"btnPagamento", "cadrecboleto.aspx", "lblalucodigo"}), ({"btnDigitalizar", "caddigialuno.aspx", "LBLALUCODIGO"})}
            n.Abrir("cadaluno.aspx?aluCodigo=" & codigo)
            n.Enviar(par(0))
            ' The student code must travel in a lower-case alucodigo query parameter.
            Assert.Equal("/" & par(1) & "?alucodigo=" & codigo, n.Url.PathAndQuery)
            If par(0) <> "btnDigitalizar" Then Assert.Equal(codigo, Rotulo(n, par(2)))
        Next
    End Sub

    <Fact>
    Public Sub EnderecoAlunoIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        Dim codigo = NovoAluno(n, Unico("Aluno ")), rua = Unico("Rua "), tipo = Unico("Tipo ")
        Incluir(n, "CadTipoEndereco.aspx", "edtTenDescricao", tipo)
        ' A new address type gives lstTenCodigo a known value to read back.
        Dim codigoTipo = Dados.Codigo(n, tipo)
        n.Abrir("cadEnderecoAluno.aspx?alucodigo=" & codigo)
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtEndCEP", "01000-000", "edtEndRua", rua, "edtEndCidade", "São Paulo", "lstTenCodigo", codigoTipo, "rdbFlagSituacao", "I")
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        n.Abrir("cadEnderecoAluno.aspx?alucodigo=" & codigo)
        Clicar(n, rua)
        Assert.Equal("São Paulo", n.Valor("edtEndCidade"))
        ' Valor reads the list's selected option and the checked radio, so both must keep what was
        ' saved.
        Assert.Equal({codigoTipo, "I"}, {n.Valor("lstTenCodigo"), n.Valor("rdbFlagSituacao")})
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtEndRua", rua & " B")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Clicar(n, rua & " B")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        ' rua is a prefix of the changed street, so this also proves the changed row is gone.
        Assert.DoesNotContain(rua, n.Html)
    End Sub

    <Fact>
    Public Sub MatriculaComCobrancaAlterarExcluir()
        Dim n As New Navegador, m = Matricular(n)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        ' The enrolment's charge row shows the class, 150,50, the due date 10/02/2025 and N.
        Assert.Matches("<td>Turma [^<]*</td><td>150,50</td><td>10/02/2025</td><td>N</td>", n.Html)
        Clicar(n, "150,50")
        Assert.Equal(m(1), n.Valor("lstTurCodigo"))
        Assert.Equal(m(2), n.Valor("lstConta"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtRecVlrTotalRecebido", "abc")
        ' A non-numeric value is not saved, and the page still shows the typed abc.
        Assert.Equal("abc", n.Valor("edtRecVlrTotalRecebido"))
        n.Enviar("btnSalvar", "edtRecVlrTotalRecebido", "200,00")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        ' After a successful save the class list returns to option 0.
        Assert.Equal("0", n.Valor("lstTurCodigo"))
        Clicar(n, "200,00")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain("200,00", n.Html)
        ' Deleting the charge also removes the enrolment row.
        Assert.Equal("", Linha(n, "Turma " & m(5)))
        n.Abrir("CadAReceber.aspx")
        Pesquisar(n, m(2))
        ' The receivable for the enrolment's account, dated 10/02/2025, must be gone as well.
        Assert.Equal("", Linha(n, "10/02/2025"))
        n.Abrir("cadalututurma.aspx")
        ' A non-numeric code posted by the field's own event must bring up the prompt alert.
        n.Evento("edtalucodigo", "", "edtalucodigo", "abc")
        Assert.Contains("Informe o codigo do aluno que você deseja visualizar a matricula e pressione TAB !", n.Alertas())
    End Sub

    <Fact>
    Public Sub CobrancaAlterarERegistrarPagamento()
        Dim n As New Navegador, m = Matricular(n)
        n.Enviar("btnPagamento")
        Clicar(n, "150,50")
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "lbldtpag", "31/02/2025", "edtRecVlrTotalRecebido", "160,00")
        ' 31/02/2025 is not a real date, so the save does not go through, and the typed value
        ' stays on the page.
        Assert.Equal("160,00", n.Valor("edtRecVlrTotalRecebido"))
        n.Enviar("btnSalvar", "lblpgtefetuado", "S", "lbldtpag", "11/02/2025", "edtRecVlrTotalRecebido", "160,00")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        ' The row shows the new value and S, and the due date stays 10/02/2025.
        Assert.Matches("<td>160,00</td><td>10/02/2025</td><td>S</td>", n.Html)
        Clicar(n, "160,00")
        Assert.Equal("11/02/2025", n.Valor("lbldtpag"))
        ' Reopening the paid charge shows the payment date and the notice that payment is already
        ' made.
        Assert.Contains("Pagamento já efetuado.", n.Html)
        n.Abrir("cadRecBoleto.aspx")
        n.Evento("edtalucodigo", "", "edtalucodigo", "abc")
        Assert.Contains("Informe o codigo do aluno que você deseja visualizar a matricula e pressione TAB !", n.Alertas())
    End Sub

    <Fact>
    Public Sub DocumentosDoAlunoMudamOEstadoDosBotoes()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("caddigialuno.aspx?alucodigo=1")
        n.Enviar("btnIncluir")
        ' Incluir locks Incluir and the Aluno button and unlocks Salvar.
        Assert.True(n.Desabilitado("btnIncluir") AndAlso n.Desabilitado("btnAluno"))
        Assert.False(n.Desabilitado("btnSalvar"))
        n.Enviar("btnExcluir")
        ' Excluir locks the text field and Salvar, and it unlocks the navigation buttons.
        Assert.True(n.Desabilitado("edtEndObs") AndAlso n.Desabilitado("btnSalvar"))
        Assert.False(n.Desabilitado("btnIncluir") OrElse n.Desabilitado("btnAluno") OrElse n.Desabilitado("btnEndereco"))
        n.Enviar("btnCancelar")
        Assert.False(n.Desabilitado("edtEndObs"))
    End Sub

    <Fact>
    Public Sub FuncionarioIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        Dim func = Unico("Func ")
        ' The employee page takes the name in a field named edtAluNome.
        Incluir(n, "CadFuncionario.aspx", "edtAluNome", func, "edtFunFuncao", "Vendedor", "edtFunDataAdmissao", "02/03/2024")
        Clicar(n, func)
        Assert.Equal("02/03/2024", n.Valor("edtFunDataAdmissao"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtFunFuncao", New String("x"c, 61))
        ' A 61-character function is not accepted, and the field stays editable.
        Assert.False(n.Desabilitado("edtFunFuncao"))
        n.Enviar("btnSalvar", "edtFunFuncao", "Gerente")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        ' In the grid row, the name is followed by one cell and then the function.
        Assert.Matches(Regex.Escape(func) & "</td><td>[^<]*</td><td>Gerente<", n.Html)
        Clicar(n, func)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain(func, n.Html)
    End Sub

    <Fact>
    Public Sub FuncionarioAbertoPeloEndereco()
        Dim n As New Navegador
        n.Entrar()
        Dim tipo = Unico("Tipo "), func = Unico("Func ")
        Incluir(n, "CadTipoFuncionario.aspx", "edtTFuDescricao", tipo)
        Dim codigoTipo = Codigo(n, tipo)
        Incluir(n, "CadFuncionario.aspx", "edtAluNome", func, "lstTFuCodigo", codigoTipo, "edtFunFuncao", "Vendedor")
        n.Enviar("btnEndereco")
        ' Going to Endereço and back through btnFuncionario must reopen the same employee with its
        ' saved values.
        n.Enviar("btnFuncionario")
        Assert.Equal(func, n.Valor("edtAluNome"))
        Assert.Equal("Vendedor", n.Valor("edtFunFuncao"))
        Assert.Equal(codigoTipo, n.Valor("lstTFuCodigo"))
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtFunFuncao", "Gerente")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        ' The cell between the name and the function shows the type's description.
        Assert.Matches(Regex.Escape(func) & "</td><td>" & tipo & "</td><td>Gerente<", n.Html)
        n.Abrir("CadFuncionario.aspx?FunCodigo=1<2")
        Assert.Equal("1&lt;2", Rotulo(n, "lblalucodigo"))
        n.Abrir("cadFuncionarioEndereco.aspx?FunCodigo=1<2")
        ' Both employee pages must echo a code containing < HTML-encoded.
        Assert.Equal("1&lt;2", Rotulo(n, "LBLALUCODIGO"))
    End Sub

    ' cadfuncionariomenu.aspx's Endereço button posts to the employee-address page with no code, and
    ' caddigialuno.aspx's sends an empty one.
    <Fact>
    Public Sub EnderecoSemCodigoAbreVazio()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("cadFuncionarioEndereco.aspx")
        Assert.Empty(n.Alertas())
        ' With no code, the page must still render its grid and raise no alert.
        Assert.Contains("id=""DgPesquisa""", n.Html)
        n.Abrir("caddigialuno.aspx")
        n.Enviar("btnEndereco")
        ' The Endereço button on caddigialuno.aspx sends alucodigo with an empty value.
        Assert.Equal("/cadEnderecoAluno.aspx?alucodigo=", n.Url.PathAndQuery)
        Assert.Empty(n.Alertas())
        Assert.Contains("id=""DgPesquisa""", n.Html)
    End Sub

    <Fact>
    Public Sub EnderecoFuncionarioIncluirAlterarExcluir()
        Dim n As New Navegador
        n.Entrar()
        Dim rua = Unico("Rua "), tipo = Unico("Tipo ")
        Incluir(n, "CadTipoEndereco.aspx", "edtTenDescricao", tipo)
        Dim codigoTipo = Dados.Codigo(n, tipo), codigo = NovoFuncionario(n)
        n.Enviar("btnEndereco")
        ' Endereço, pressed on the page that NovoFuncionario leaves open, must carry the
        ' employee's code into the label.
        Assert.Equal(codigo, Rotulo(n, "LBLALUCODIGO"))
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtEndCEP", "02000-000", "edtEndRua", rua, "lstTenCodigo", codigoTipo, "rdbFlagSituacao", "I")
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        n.Abrir("cadFuncionarioEndereco.aspx?FunCodigo=" & codigo)
        Clicar(n, rua)
        Assert.Equal({codigoTipo, "I"}, {n.Valor("lstTenCodigo"), n.Valor("rdbFlagSituacao")})
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtEndCidade", "Campinas")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        ' The grid must show the new city after the save.
        Assert.Contains("<td>Campinas</td>", n.Html)
        Clicar(n, rua)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        Assert.DoesNotContain(rua, n.Html)
    End Sub
End Class
