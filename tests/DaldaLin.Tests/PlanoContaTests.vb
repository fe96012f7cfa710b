' Plano de contas (PlanoConta.aspx), its items (planoconta_item.aspx) and the two pages without database work.
Public Class PlanoContaTests
    ' Signs in and includes a plan of the year 2031 on a new account; returns its code.
    Private Shared Function NovoPlano(ByVal n As Navegador, ByVal descricao As String) As String
        ' Signs in here, so callers need not do it themselves.
        n.Entrar()
        ' VB evaluates the arguments before Incluir runs, so NovaConta's page visits finish first.
        ' The pairs fix the year 2031, movement type 2 and start month 3, which the later tests
        ' search and check.
        Incluir(n, "PlanoConta.aspx", "edtDescricao", descricao, "lstconta", NovaConta(n, Unico()), "lsttipomovimento", "2", "edtdiavencimenento", "10", "edtanovigencia", "2031", "lstmesini", "3", "edtObservacoes", "Obs")
        ' The code is read from the label on the page that Incluir leaves.
        Return Rotulo(n, "lblPlcCodigo")
    End Function

    ' Includes an item (value 150,50) on a new plan and opens the items page again; returns the plan code.
    Private Shared Function NovoItem(ByVal n As Navegador) As String
        Dim plano = NovoPlano(n, Unico("Plano ")), funcionario = NovoFuncionario(n)
        n.Abrir("planoconta_item.aspx?plcCodigo=" & plano)
        n.Enviar("btnIncluir")
        ' Posting classification 1 as its own event fills lstTicDescricao before the item is
        ' saved.
        n.Evento("lstClsDescricao", "", "lstClsDescricao", "1")
        n.Enviar("btnSalvar", "lstTicDescricao", "1", "lstFpgCodigo", "2", "lstfuncodigo", funcionario, "edtVlrTotal", "150,50")
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        ' The page is reopened so that the items grid is freshly loaded for the caller.
        n.Abrir("planoconta_item.aspx?plcCodigo=" & plano)
        Return plano
    End Function

    <Fact>
    Public Sub IncluirPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Unico("Plano "))
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Assert.Matches("^[0-9]+$", codigo)
        ' Once the plan is saved, its items button must be enabled.
        Assert.False(n.Desabilitado("BtnItens"))
    End Sub

    <Fact>
    Public Sub PesquisarPlanoEAbrirDaGrade()
        Dim n As New Navegador, descricao = Unico("Plano ")
        Dim codigo = NovoPlano(n, descricao)
        n.Enviar("btnPesquisar")
        ' Searches by the description and by the year and type that NovoPlano set.
        n.Enviar("Button1", "edtPesNomePlanoConta", descricao, "edtpesano", "2031", "lstpestipomovimento", "2")
        Clicar(n, descricao)
        Assert.Equal(codigo, Rotulo(n, "lblPlcCodigo"))
        Assert.Equal(descricao, n.Valor("edtDescricao"))
        ' The start month 3 set by NovoPlano must come back selected.
        Assert.Equal("3", n.Valor("lstmesini"))
    End Sub

    <Fact>
    Public Sub AbrirPlanoPeloCodigo()
        Dim n As New Navegador, descricao = Unico("Plano ")
        Dim codigo = NovoPlano(n, descricao)
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        Assert.Equal(descricao, n.Valor("edtDescricao"))
        Assert.Equal("2031", n.Valor("edtanovigencia"))
        Assert.False(n.Desabilitado("BtnItens"))
        n.Abrir("PlanoConta.aspx?PLCCodigo=1 < 2")
        ' A code with < must be echoed HTML-encoded.
        Assert.Contains(">1 &lt; 2<", n.Html)
    End Sub

    <Fact>
    Public Sub AlterarPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Unico("Plano "))
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtanovigencia", "abc")
        ' A non-numeric year is not saved, and the field stays editable.
        Assert.False(n.Desabilitado("edtanovigencia"))
        n.Enviar("btnSalvar", "edtDescricao", "Alterado " & codigo, "edtanovigencia", "2031")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        Assert.Equal("Alterado " & codigo, n.Valor("edtDescricao"))
    End Sub

    <Fact>
    Public Sub ExcluirPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Unico("Plano "))
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        ' A deleted plan opened by code raises the page's not-found alert.
        Assert.Contains("Boleto do Aluno Não Encontrado", n.Alertas())
    End Sub

    <Fact>
    Public Sub ItensDoPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Unico("Plano "))
        n.Enviar("BtnItens")
        Assert.EndsWith("planoconta_item.aspx", n.Url.AbsolutePath)
        Assert.Equal(codigo, Rotulo(n, "lblplccodigo"))
        n.Abrir("planoconta_item.aspx?plcCodigo=1 < 2")
        Assert.Contains(">1 &lt; 2<", n.Html)
    End Sub

    <Fact>
    Public Sub PlanoSemDescricaoNaoGrava()
        ' Next(7900) gives 0 to 7899, so the year falls from 2100 to 9999, unlikely to match any
        ' other plan.
        Dim n As New Navegador, ano = (2100 + Random.Shared.Next(7900)).ToString()
        n.Entrar()
        n.Abrir("PlanoConta.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtanovigencia", ano, "edtObservacoes", "Obs")
        ' Description, due day and account are all missing, and the alert lists them in that
        ' order.
        Assert.Contains("Atenção! Verifique o(s) seguinte(s) campo(s): " & vbLf & "Descricao / Nome do Plano de contas" & vbLf & "Dia para Vencimento" & vbLf & "Conta" & vbLf, n.Alertas())
        n.Abrir("PlanoConta.aspx")
        n.Enviar("btnPesquisar")
        n.Enviar("Button1", "edtpesano", ano)
        ' Searching the year must show no row for it.
        Assert.DoesNotContain("<td>" & ano & "</td>", n.Html)
    End Sub

    <Fact>
    Public Sub IncluirEAbrirItem()
        Dim n As New Navegador
        NovoItem(n)
        ' The item saved with description 1 is opened by the text Taxa de Matrícula.
        Clicar(n, "Taxa de Matrícula")
        Assert.Equal("150,5000", n.Valor("edtVlrTotal"))
        Assert.Equal("2", n.Valor("lstFpgCodigo"))
        ' The value reads back with four decimals, and the field is locked when the item is opened
        ' from the grid.
        Assert.True(n.Desabilitado("edtVlrTotal"))
    End Sub

    <Fact>
    Public Sub AlterarItem()
        Dim n As New Navegador
        NovoItem(n)
        Clicar(n, "Taxa de Matrícula")
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtVlrTotal", "abc")
        ' A non-numeric value is kept on the page instead of being saved.
        Assert.Equal("abc", n.Valor("edtVlrTotal"))
        n.Enviar("btnSalvar", "edtVlrTotal", "200,25")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Contains(">200,25<", n.Html)
        ' The grid must show the new value, and the old value must be gone.
        Assert.DoesNotContain(">150,50<", n.Html)
    End Sub

    <Fact>
    Public Sub ExcluirItem()
        Dim n As New Navegador
        NovoItem(n)
        Clicar(n, "Taxa de Matrícula")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        ' The item's row must be gone from the grid.
        Assert.DoesNotContain("Taxa de Matrícula<", n.Html)
    End Sub

    ' Excluir locks the fields, Incluir leaves only Salvar and Cancelar, Salvar unlocks the fields again.
    <Theory>
    <InlineData("cadDespesaFixa.aspx", "edtPlcAno")>
    <InlineData("cadarquivoretorno.aspx", "edtflagincatu")>
    Public Sub BotoesECamposMudamDeEstado(ByVal pagina As String, ByVal campo As String)
        Dim n As New Navegador
        n.Entrar()
        n.Abrir(pagina)
        n.Enviar("btnExcluir")
        Assert.True(n.Desabilitado(campo))
        Assert.True(n.Desabilitado("btnExcluir"))
        n.Enviar("btnIncluir")
        ' edtflagincatu is checked on both pages, whatever campo names, and Incluir sets it to I.
        Assert.Equal("I", n.Valor("edtflagincatu"))
        Assert.True(n.Desabilitado("btnIncluir"))
        Assert.False(n.Desabilitado("btnSalvar"))
        n.Enviar("btnSalvar")
        ' Salvar must unlock the field that Excluir locked.
        Assert.False(n.Desabilitado(campo))
    End Sub
End Class
