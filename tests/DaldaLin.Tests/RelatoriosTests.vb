' Reports (RelBalanceteAnual, RelCursoTurma, relextrato, relprevisao, relsimulacao) and the student list print of
' cadaluno: the data goes in through the register pages, the download must hold its rows.
Public Class RelatoriosTests
    ' A receivable of 150,50 due 10/03/2031 on a new account, paid 12/03/2031 when baixa is "S"; returns the account code.
    Private Shared Function Titulo(ByVal n As Navegador, ByVal baixa As String) As String
        ' Only "S" fills the payment date, so any other flag leaves the receivable open; element 1
        ' of NovoTitulo's result is the account code.
        Return NovoTitulo(n, "CadAReceber.aspx", "lstFpgCodigo", "1", "lstRecFlagBaixa", baixa, "edtRecDtPagamento", If(baixa = "S", "12/03/2031", ""))(1)
    End Function

    ' Opens the report page and prints with the fields given.
    Private Shared Function Imprimir(ByVal n As Navegador, ByVal pagina As String, ParamArray campos() As String) As String
        n.Abrir(pagina)
        ' The fields alternate as name, value pairs, which is how every caller passes them.
        Return n.Enviar("btnImprimir", campos)
    End Function

    <Fact>
    Public Sub BalanceteAnual()
        Dim n As New Navegador, cbc = Titulo(n, "S")
        Dim f = Imprimir(n, "RelBalanceteAnual.aspx", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".xls")
        Assert.Contains("@Conta = " & cbc & vbCrLf & "Mes" & vbTab, f)
        ' The title is paid in March, so the February row is all 0,00 and the March row has 150,50
        ' in its first and third columns.
        Assert.Contains("Fev" & vbTab & "0,00" & vbTab & "0,00" & vbTab & "0,00" & vbCrLf & "Mar" & vbTab & "150,50" & vbTab & "0,00" & vbTab & "150,50", f)
    End Sub

    <Fact>
    Public Sub ExtratoMensal()
        Dim n As New Navegador, cbc = Titulo(n, "S")
        Dim f = Imprimir(n, "relextrato.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lsttipomovimento", "1", "lstTipoExportacao", ".pdf")
        Assert.StartsWith("%PDF-1.4", f)
        ' The "." in Matr.cula matches the accented letter as any single character, and the
        ' escaped parentheses match the PDF's text string delimiters.
        Assert.Matches("\(12/03/2031  Conta \w+  A Receber  Taxa de Matr.cula  Func \w+  150,50\)", f)
        ' With movement type "2" the receivable row must be absent.
        Assert.DoesNotContain("2031  Conta", Imprimir(n, "relextrato.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lsttipomovimento", "2", "lstTipoExportacao", ".pdf"))
    End Sub

    <Fact>
    Public Sub Previsao()
        ' The title stays unpaid, so the forecast lists it under its due date 10/03/2031.
        Dim n As New Navegador, cbc = Titulo(n, "N")
        Dim f = Imprimir(n, "relprevisao.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".doc")
        Assert.Matches("\n10/03/2031\tConta \w+\tA Receber\tTaxa de Matrícula\tFunc \w+\t150,50\r\n", f)
    End Sub

    <Fact>
    Public Sub Simulacao()
        Dim n As New Navegador, cbc = Titulo(n, "N")
        Dim f = Imprimir(n, "relsimulacao.aspx", "lstmes", "3", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".xls")
        Assert.Matches("\n10/03/2031\tConta \w+\tTaxa de Matrícula\t150,50\t150,50\r\n", f)
        ' February excludes a title due in March, so its date must not appear.
        Assert.DoesNotContain("10/03/2031", Imprimir(n, "relsimulacao.aspx", "lstmes", "2", "edtano", "2031", "lstconta", cbc, "lstTipoExportacao", ".xls"))
    End Sub

    <Fact>
    Public Sub CursoTurma()
        Dim n As New Navegador, m = Matricular(n)
        n.Abrir("RelCursoTurma.aspx")
        ' The course change event is raised with m(0) before the print posts class m(1).
        n.Evento("lstCurDescricao", "", "lstCurDescricao", m(0))
        Dim f = n.Enviar("btnImprimir", "lstTurCodigo", m(1), "lstTipoExportacao", ".pdf")
        ' m(5) fills the course, class and student names, and m(4) sits between class and student.
        Assert.Contains("(Curso " & m(5) & "  Turma " & m(5) & "  " & m(4) & "  Aluno " & m(5) & "  111)", f)
    End Sub

    <Fact>
    Public Sub ListaDeAlunos()
        Dim n As New Navegador, s = Unico()
        n.Entrar()
        NovoAluno(n, "Aluno " & s)
        n.Abrir("cadaluno.aspx")
        n.Enviar("btnPesquisar")
        Dim f = n.Enviar("btnImprimir", "edtPesqCliNome", s, "lstTipoExportacao", ".xls")
        Assert.Contains("@CliNome = " & s & vbCrLf, f)
        ' Each row starts with a numeric code, then the name, 111 and 222, separated by tabs.
        Assert.Matches("\n\d+\tAluno " & s & "\t111\t222\t", f)
    End Sub
End Class
