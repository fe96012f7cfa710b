' Registers: banks, agencies, accounts, account types, classifications, title descriptions, address and
' employee types, courses and classes. Each page: include, find it in the grid, open it, change it (delete where enabled).
Public Class CadastrosTests
    ' Signs in, then Dados.Incluir.
    Private Shared Function Incluir(ByVal pagina As String, ParamArray campos() As String) As Navegador
        ' Each call signs in a new Navegador, so data made here comes from its own session.
        Dim n As New Navegador
        n.Entrar()
        Dados.Incluir(n, pagina, campos)
        Return n
    End Function

    ' Includes with the name in the field (plus the other fields), opens the row (every field shows its saved value,
    ' read-only), then Alterar and Salvar with the name & " alt", which the grid then shows.
    Private Shared Function IncluirAbrirAlterar(ByVal pagina As String, ByVal campo As String, ByVal nome As String, ParamArray outros() As String) As Navegador
        ' campo and nome go first. outros are name-value pairs.
        Dim n = Incluir(pagina, {campo, nome}.Concat(outros).ToArray())
        Clicar(n, nome)
        ' Even indexes are field names and the next item is the expected value, e.g.
        ' "lstBcnCodigo", bcn.
        For i = 0 To outros.Length - 1 Step 2
            Assert.Equal(outros(i + 1), n.Valor(outros(i)))
        Next
        Assert.Equal(nome, n.Valor(campo))
        ' The opened record is read-only until Alterar.
        Assert.True(n.Desabilitado(campo))
        n.Enviar("btnAlterar")
        If pagina <> "CadTipoFuncionario.aspx" Then ' a text too long for its column fails the save and stays in the field
            ' One hundred extra characters make the save fail. The field keeps the long text, and
            ' the next Salvar still works.
            n.Enviar("btnSalvar", campo, nome & New String("x"c, 100))
            Assert.Equal(nome & New String("x"c, 100), n.Valor(campo))
        End If
        n.Enviar("btnSalvar", campo, nome & " alt")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        ' The exact cell is matched, so the new name must be a whole cell.
        Assert.Contains("<td>" & nome & " alt</td>", n.Html)
        Return n
    End Function

    Private Shared Sub Excluir(ByVal n As Navegador, ByVal nome As String)
        Clicar(n, nome)
        ' Excluir must be enabled on the opened record.
        Assert.False(n.Desabilitado("btnExcluir"))
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        ' Only the exact cell is checked, because the name may still appear inside other text.
        Assert.DoesNotContain("<td>" & nome & "</td>", n.Html)
    End Sub

    <Fact>
    Public Sub Banco()
        Dim nome = Unico("Banco ")
        ' The row now shows nome & " alt", given by IncluirAbrirAlterar.
        Excluir(IncluirAbrirAlterar("CadBanco.aspx", "edtBcnDescricao", nome), nome & " alt")
    End Sub

    <Fact>
    Public Sub Agencia()
        Dim banco = Unico("Banco ")
        ' The bank's code is read from the grid on the page shown after its Salvar.
        Dim bcn = Codigo(Incluir("CadBanco.aspx", "edtBcnDescricao", banco), banco)
        Dim nome = Unico("Agencia ")
        Excluir(IncluirAbrirAlterar("CadAgencia.aspx", "edtAgeDescricao", nome, "lstBcnCodigo", bcn), nome & " alt")
    End Sub

    <Fact>
    Public Sub ContaBanco()
        Dim banco = Unico("Banco "), agencia = Unico("Agencia ")
        Dim bcn = Codigo(Incluir("CadBanco.aspx", "edtBcnDescricao", banco), banco)
        Dim age = Codigo(Incluir("CadAgencia.aspx", "edtAgeDescricao", agencia, "lstBcnCodigo", bcn), agencia)
        Dim nome = Unico("Conta ")
        ' The account type is posted as "2" in lsttcocodigo.
        Dim n = IncluirAbrirAlterar("cadContaBanco.aspx", "edtCbcDescricao", nome, "lstageCodigo", age, "lsttcocodigo", "2")
        Clicar(n, nome & " alt")
        Assert.False(n.Desabilitado("btnExcluir"))
        n.Enviar("btnExcluir")
        ' The account is not deleted but marked inactive. Its row stays and shows I.
        Assert.Contains("O Registro foi Marcado como Inativo com sucesso!", n.Alertas())
        Assert.Contains("<td>I</td>", Linha(n, nome & " alt"))
    End Sub

    <Fact>
    Public Sub TipoContaMudaBotoesECampos()
        Dim n As New Navegador
        n.Entrar()
        n.Abrir("cadtipoconta.aspx")
        ' Excluir with no record open leaves the description and Alterar disabled.
        n.Enviar("btnExcluir")
        Assert.True(n.Desabilitado("edtTicDescricao") And n.Desabilitado("btnAlterar"))
        n.Enviar("btnIncluir")
        Assert.True(n.Desabilitado("btnIncluir") And Not n.Desabilitado("btnSalvar"))
        ' Salvar with an empty description leaves the field open for editing.
        n.Enviar("btnSalvar")
        Assert.False(n.Desabilitado("edtTicDescricao"))
        n.Enviar("btnCancelar")
        ' Cancelar returns to the start state: Salvar off, Incluir on.
        Assert.True(n.Desabilitado("btnSalvar") And Not n.Desabilitado("btnIncluir"))
    End Sub

    <Fact>
    Public Sub Classificacao()
        ' Sixty extra characters are enough to make this page's save fail.
        Dim nome = Unico("Classificacao "), longo = nome & New String("x"c, 60)
        Dim n = IncluirAbrirAlterar("CadClassificacao.aspx", "edtClsDescricao", nome)
        Excluir(n, nome & " alt")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtClsDescricao", longo)
        ' The failed save keeps the long text in the field.
        Assert.Equal(longo, n.Valor("edtClsDescricao"))
    End Sub

    <Fact>
    Public Sub DescricaoTitulo()
        Dim nome = Unico("Titulo ")
        Dim n = IncluirAbrirAlterar("CadDescricaoTitulo.aspx", "edtTicDescricao", nome, "lstClsCodigo", "1", "rdbFlagSituacao", "I")
        ' Reloading the page shows the situation that was saved, not the value left in the form.
        n.Abrir("CadDescricaoTitulo.aspx")
        Clicar(n, nome & " alt")
        Assert.Equal("I", n.Valor("rdbFlagSituacao"))
        Excluir(n, nome & " alt")
    End Sub

    <Fact>
    Public Sub TipoEndereco()
        Dim nome = Unico("Endereco ")
        Excluir(IncluirAbrirAlterar("CadTipoEndereco.aspx", "edtTenDescricao", nome), nome & " alt")
    End Sub

    <Fact>
    Public Sub TipoFuncionario()
        Dim nome = Unico("Funcionario ")
        Excluir(IncluirAbrirAlterar("CadTipoFuncionario.aspx", "edtTFuDescricao", nome, "rdbTfuFlagSituacao", "I"), nome & " alt")
    End Sub

    <Fact>
    Public Sub Curso()
        Dim nome = Unico("Curso ")
        Dim n = IncluirAbrirAlterar("cadCurso.aspx", "edtDescricao", nome, "edtCargaHoraria", "40", "rdbCurFlagSituacao", "I")
        ' The row shows description, hours and a date that must equal today's date on the test
        ' machine, as dd/MM/yyyy.
        Assert.Contains("<td>" & nome & " alt</td><td>40</td><td>" & DateTime.Now.ToString("dd/MM/yyyy") & "</td>", n.Html)
        Excluir(n, nome & " alt")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtDescricao", nome, "edtCargaHoraria", "abc")
        ' A non-numeric hour count is not saved and stays in the field.
        Assert.Equal("abc", n.Valor("edtCargaHoraria"))
    End Sub

    <Fact>
    Public Sub Turma()
        Dim curso = Unico("Curso "), nome = Unico("Turma ")
        Dim cur = Codigo(Incluir("cadCurso.aspx", "edtDescricao", curso, "edtCargaHoraria", "40"), curso)
        ' The class belongs to the course just made, with period "3".
        Excluir(IncluirAbrirAlterar("CadTurma.aspx", "edtTurDescricao", nome, "lstCurCodigo", cur, "lstTurPeriodo", "3"), nome & " alt")
    End Sub

    <Fact>
    Public Sub CampoObrigatorioVazioMostraAlertaENaoGrava()
        Dim n As New Navegador, nome = Unico("Curso ")
        n.Entrar()
        n.Abrir("cadCurso.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtDescricao", nome)
        ' The missing field is listed between line feeds.
        Assert.Contains("Atenção! Verifique o(s) seguinte(s) campo(s): " & vbLf & "Carga HR " & vbLf, n.Alertas())
        n.Abrir("cadCurso.aspx")
        ' A fresh load shows the course was never saved.
        Assert.DoesNotContain(nome, n.Html)
    End Sub
End Class
