' Reports (RelBalanceteAnual, RelCursoTurma, relextrato, relprevisao, relsimulacao) and the student list print of
' cadaluno: the data goes in through the register pages, the download must hold its rows.
Public Class RelatoriosTests
    ' The value of the list option whose text holds the given text.
    Private Shared Function Opcao(ByVal n As Navegador, ByVal texto As String) As String
        Return Regex.Match(n.Html, "<option\b[^>]*\bvalue=""(\d+)""[^>]*>[^<]*" & Regex.Escape(texto)).Groups(1).Value
    End Function

    ' Opens the page, Incluir, then Salvar with the fields given (list values found by option text through Opcao).
    Private Shared Sub Incluir(ByVal n As Navegador, ByVal pagina As String, ParamArray campos() As String)
        n.Abrir(pagina)
        n.Enviar("btnIncluir")
        n.Enviar("btnSalvar", campos)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
    End Sub

    ' Signs in and includes bank, agency, account "Conta <s>" and employee "Func <s>".
    Private Shared Function Conta(ByVal n As Navegador) As String
        Dim s = Guid.NewGuid().ToString("N").Substring(0, 8)
        n.Entrar()
        Incluir(n, "CadBanco.aspx", "edtBcnDescricao", "Banco " & s)
        n.Abrir("CadAgencia.aspx")
        Incluir(n, "CadAgencia.aspx", "lstBcnCodigo", Opcao(n, "Banco " & s), "edtAgeDescricao", "Ag " & s)
        n.Abrir("cadContaBanco.aspx")
        Incluir(n, "cadContaBanco.aspx", "lstageCodigo", Opcao(n, "Ag " & s), "lsttcocodigo", "1", "edtCbcDescricao", "Conta " & s)
        Incluir(n, "CadFuncionario.aspx", "edtAluNome", "Func " & s)
        Return s
    End Function

    ' A receivable of 150,50 due 10/03/2031 on a new account, paid 12/03/2031 when baixa is "S"; returns the account code.
    Private Shared Function Titulo(ByVal n As Navegador, ByVal baixa As String) As String
        Dim s = Conta(n)
        n.Abrir("CadAReceber.aspx")
        n.Enviar("btnIncluir")
        n.Evento("lstClsDescricao", "", "lstClsDescricao", "1")
        Dim cbc = Opcao(n, "Conta " & s)
        n.Enviar("btnSalvar", "lstTicDescricao", "1", "lstFpgCodigo", "1", "lstfuncodigo", Opcao(n, "Func " & s), "lstconta", cbc,
                 "edtRecDtVencimento", "10/03/2031", "edtRecVlrTotalRecebido", "150,50", "lstRecFlagBaixa", baixa,
                 "edtRecDtPagamento", If(baixa = "S", "12/03/2031", ""))
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Return cbc
    End Function

    ' Opens the report page and prints with the fields given.
    Private Shared Function Imprimir(ByVal n As Navegador, ByVal pagina As String, ParamArray campos() As String) As String
        n.Abrir(pagina)
        Return n.Enviar("btnImprimir", campos)
    End Function

    <Fact>
    Public Sub BalanceteAnual()
        Dim n As New Navegador, cbc = Titulo(n, "S")
        Dim f = Imprimir(n, "RelBalanceteAnual.aspx", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".xls")
        Assert.Contains("@Conta = " & cbc & vbCrLf & "Mes" & vbTab, f)
        Assert.Contains("Fev" & vbTab & "0,00" & vbTab & "0,00" & vbTab & "0,00" & vbCrLf & "Mar" & vbTab & "150,50" & vbTab & "0,00" & vbTab & "150,50", f)
    End Sub

    <Fact>
    Public Sub ExtratoMensal()
        Dim n As New Navegador, cbc = Titulo(n, "S")
        Dim f = Imprimir(n, "relextrato.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lsttipomovimento", "1", "lstTipoExportacao", ".pdf")
        Assert.StartsWith("%PDF-1.4", f)
        Assert.Matches("\(12/03/2031  Conta \w+  A Receber  Taxa de Matr.cula  Func \w+  150,50\)", f)
        Assert.DoesNotContain("2031  Conta", Imprimir(n, "relextrato.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lsttipomovimento", "2", "lstTipoExportacao", ".pdf"))
    End Sub

    <Fact>
    Public Sub Previsao()
        Dim n As New Navegador, cbc = Titulo(n, "N")
        Dim f = Imprimir(n, "relprevisao.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".doc")
        Assert.Matches("\n10/03/2031\tConta \w+\tA Receber\tTaxa de Matrícula\tFunc \w+\t150,50\r\n", f)
    End Sub

    <Fact>
    Public Sub Simulacao()
        Dim n As New Navegador, cbc = Titulo(n, "N")
        Dim f = Imprimir(n, "relsimulacao.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".xls")
        Assert.Matches("\n10/03/2031\tConta \w+\tTaxa de Matrícula\t150,50\t150,50\r\n", f)
        Assert.DoesNotContain("10/03/2031", Imprimir(n, "relsimulacao.aspx", "lstmes", "2", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".xls"))
    End Sub

    <Fact>
    Public Sub CursoTurma()
        Dim n As New Navegador, s = Conta(n)
        Incluir(n, "cadCurso.aspx", "edtDescricao", "Curso " & s, "edtCargaHoraria", "40")
        n.Abrir("CadTurma.aspx")
        Incluir(n, "CadTurma.aspx", "lstCurCodigo", Opcao(n, "Curso " & s), "edtTurDescricao", "Turma " & s)
        Incluir(n, "cadaluno.aspx", "edtAluNome", "Aluno " & s, "edtAluDataNasc", "03/05/2001", "edtAluCPF", "111", "edtAluRG", "222")
        Dim aluno = Regex.Match(n.Html, "id=""lblAluCodigo""[^>]*>(\d+)<").Groups(1).Value
        n.Abrir("cadalututurma.aspx?alucodigo=" & aluno)
        n.Enviar("btnIncluir")
        n.Evento("lstCurDescricao", "", "lstCurDescricao", Opcao(n, "Curso " & s))
        n.Enviar("btnSalvar", "lstTurCodigo", Opcao(n, "Turma " & s), "lstFunCodigo", Opcao(n, "Func " & s), "lstFpgCodigo", "1",
                 "lstConta", Opcao(n, "Conta " & s), "edtRecVlrTotalRecebido", "150,50", "edtRecDtVencimento", "10/02/2031")
        n.Abrir("RelCursoTurma.aspx")
        n.Evento("lstCurDescricao", "", "lstCurDescricao", Opcao(n, "Curso " & s))
        Dim f = n.Enviar("btnImprimir", "lstTurCodigo", Opcao(n, "Turma " & s), "lstTipoExportacao", ".pdf")
        Assert.Contains("(Curso " & s & "  Turma " & s & "  " & aluno & "  Aluno " & s & "  111)", f)
    End Sub

    <Fact>
    Public Sub ListaDeAlunos()
        Dim n As New Navegador, s = Guid.NewGuid().ToString("N").Substring(0, 8)
        n.Entrar()
        Incluir(n, "cadaluno.aspx", "edtAluNome", "Aluno " & s, "edtAluDataNasc", "03/05/2001", "edtAluCPF", "111", "edtAluRG", "222")
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnPesquisar")
        Dim f = n.Enviar("btnImprimir", "edtPesqCliNome", s, "lstTipoExportacao", ".xls")
        Assert.Contains("@CliNome = " & s & vbCrLf, f)
        Assert.Matches("\n\d+\tAluno " & s & "\t111\t222\t", f)
    End Sub
End Class
