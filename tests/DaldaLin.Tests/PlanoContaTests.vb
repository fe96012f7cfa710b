' Plano de contas (PlanoConta.aspx), its items (planoconta_item.aspx) and the two pages without database work.
Public Class PlanoContaTests
    ' Rows of other areas (bank account, employee) go straight into MariaDB; returns the first value printed.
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

    Private Shared Function Nome() As String
        Return "Plano " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Shared Function Texto(ByVal n As Navegador, ByVal id As String) As String
        Return Regex.Match(n.Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    ' Clicks the grid row link whose text is given.
    Private Shared Sub Linha(ByVal n As Navegador, ByVal textoLinha As String)
        n.Evento(Regex.Match(n.Html, "__doPostBack\(&#39;([^&]+)&#39;[^>]*>" & Regex.Escape(textoLinha) & "<").Groups(1).Value)
    End Sub

    ' Signs in and includes a plan of the year 2031 on a new account; returns its code.
    Private Shared Function NovoPlano(ByVal n As Navegador, ByVal descricao As String) As String
        Dim conta = Sql("INSERT INTO banco (BcnDescricao) VALUES ('Banco T'); INSERT INTO agencia (AgeDescricao, BcnCodigo) VALUES ('Ag', LAST_INSERT_ID()); INSERT INTO contabanco (CbcDescricao, AgeCodigo, TcoCodigo) VALUES ('" & descricao & "', LAST_INSERT_ID(), 1); SELECT LAST_INSERT_ID();")
        n.Entrar()
        n.Abrir("PlanoConta.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtDescricao", descricao, "lstconta", conta, "lsttipomovimento", "2", "edtdiavencimenento", "10", "edtanovigencia", "2031", "lstmesini", "3", "edtObservacoes", "Obs")
        Return Texto(n, "lblPlcCodigo")
    End Function

    ' Includes an item (value 150,50) on a new plan and opens the items page again; returns the plan code.
    Private Shared Function NovoItem(ByVal n As Navegador) As String
        Dim plano = NovoPlano(n, Nome())
        Dim funcionario = Sql("INSERT INTO cadastro (TcadCodigo, AluNome) VALUES (2, 'Func T'); SELECT LAST_INSERT_ID();")
        n.Abrir("planoconta_item.aspx?plcCodigo=" & plano)
        n.Enviar("btnIncluir")
        n.Evento("lstClsDescricao", "", "lstClsDescricao", "1")
        n.Enviar("btnSalvar", "lstTicDescricao", "1", "lstFpgCodigo", "2", "lstfuncodigo", funcionario, "edtVlrTotal", "150,50")
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        n.Abrir("planoconta_item.aspx?plcCodigo=" & plano)
        Return plano
    End Function

    <Fact>
    Public Sub IncluirPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Nome())
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Assert.Matches("^[0-9]+$", codigo)
        Assert.False(n.Desabilitado("BtnItens"))
    End Sub

    <Fact>
    Public Sub PesquisarPlanoEAbrirDaGrade()
        Dim n As New Navegador, descricao = Nome()
        Dim codigo = NovoPlano(n, descricao)
        n.Enviar("btnPesquisar")
        n.Enviar("Button1", "edtPesNomePlanoConta", descricao, "edtpesano", "2031", "lstpestipomovimento", "2")
        Linha(n, descricao)
        Assert.Equal(codigo, Texto(n, "lblPlcCodigo"))
        Assert.Equal(descricao, n.Valor("edtDescricao"))
        Assert.Equal("3", n.Valor("lstmesini"))
    End Sub

    <Fact>
    Public Sub AbrirPlanoPeloCodigo()
        Dim n As New Navegador, descricao = Nome()
        Dim codigo = NovoPlano(n, descricao)
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        Assert.Equal(descricao, n.Valor("edtDescricao"))
        Assert.Equal("2031", n.Valor("edtanovigencia"))
        Assert.False(n.Desabilitado("BtnItens"))
    End Sub

    <Fact>
    Public Sub AlterarPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Nome())
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtDescricao", "Alterado " & codigo)
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        Assert.Equal("Alterado " & codigo, n.Valor("edtDescricao"))
    End Sub

    <Fact>
    Public Sub ExcluirPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Nome())
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
        n.Abrir("PlanoConta.aspx?PLCCodigo=" & codigo)
        Assert.Contains("Boleto do Aluno Não Encontrado", n.Alertas())
    End Sub

    <Fact>
    Public Sub ItensDoPlano()
        Dim n As New Navegador
        Dim codigo = NovoPlano(n, Nome())
        n.Enviar("BtnItens")
        Assert.EndsWith("planoconta_item.aspx", n.Url.AbsolutePath)
        Assert.Equal(codigo, Texto(n, "lblplccodigo"))
    End Sub

    <Fact>
    Public Sub PlanoSemDescricaoNaoGrava()
        Dim n As New Navegador, obs = Nome()
        n.Entrar()
        n.Abrir("PlanoConta.aspx")
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", "edtanovigencia", "2031", "edtObservacoes", obs)
        Assert.Contains("Atenção! Verifique o(s) seguinte(s) campo(s): " & vbLf & "Descricao / Nome do Plano de contas" & vbLf & "Conta" & vbLf, n.Alertas())
        Assert.Equal("0", Sql("SELECT COUNT(*) FROM planoconta WHERE PlcObservacoes = '" & obs & "'"))
    End Sub

    <Fact>
    Public Sub IncluirEAbrirItem()
        Dim n As New Navegador
        NovoItem(n)
        Linha(n, "Taxa de Matrícula")
        Assert.Equal("150,5000", n.Valor("edtVlrTotal"))
        Assert.Equal("2", n.Valor("lstFpgCodigo"))
        Assert.True(n.Desabilitado("edtVlrTotal"))
    End Sub

    <Fact>
    Public Sub AlterarItem()
        Dim n As New Navegador
        NovoItem(n)
        Linha(n, "Taxa de Matrícula")
        n.Enviar("btnAlterar")
        n.Enviar("btnSalvar", "edtVlrTotal", "200,25")
        Assert.Contains("O Registro foi Alterado com sucesso!", n.Alertas())
        Assert.Contains(">200,25<", n.Html)
        Assert.DoesNotContain(">150,50<", n.Html)
    End Sub

    <Fact>
    Public Sub ExcluirItem()
        Dim n As New Navegador
        NovoItem(n)
        Linha(n, "Taxa de Matrícula")
        n.Enviar("btnExcluir")
        Assert.Contains("O Registro foi Excluído com sucesso!", n.Alertas())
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
        Assert.Equal("I", n.Valor("edtflagincatu"))
        Assert.True(n.Desabilitado("btnIncluir"))
        Assert.False(n.Desabilitado("btnSalvar"))
        n.Enviar("btnSalvar")
        Assert.False(n.Desabilitado(campo))
    End Sub
End Class
