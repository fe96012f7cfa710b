' The list pages rebind their grid on each postback, so a test's click must not meet another test's new rows.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Test data made through the register pages, as a user makes it, and the look-ups of grids and labels the
' tests share. The Navegador given is signed in, except where said.
Public Module Dados
    ' The prefix and 8 new hex digits: a name no other test uses.
    Public Function Unico(Optional ByVal prefixo As String = "") As String
        Return prefixo & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' The text of a label.
    Public Function Rotulo(ByVal n As Navegador, ByVal id As String) As String
        Return Regex.Match(n.Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    ' The code in grid cell 0 of the row whose next cell shows the text.
    Public Function Codigo(ByVal n As Navegador, ByVal texto As String) As String
        Return Regex.Match(n.Html, "<td>(\d+)</td><td>" & Regex.Escape(texto) & "</td>").Groups(1).Value
    End Function

    ' The grid row (<tr>) holding a cell or link with the given text; "" when none.
    Public Function Linha(ByVal n As Navegador, ByVal texto As String) As String
        Return Regex.Match(n.Html, "<tr[^>]*>(?:(?!</tr>).)*>\s*" & Regex.Escape(texto) & "\s*<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
    End Function

    ' Clicks the grid link of the row holding the given text.
    Public Sub Clicar(ByVal n As Navegador, ByVal texto As String)
        Dim alvo = Regex.Match(Linha(n, texto), "__doPostBack\(&#39;([^&]+)&#39;")
        Assert.True(alvo.Success, texto & " is not in the grid")
        n.Evento(alvo.Groups(1).Value)
    End Sub

    ' Opens the page, Incluir, then Salvar with the fields given (each one open to the user).
    Public Sub Incluir(ByVal n As Navegador, ByVal pagina As String, ParamArray campos() As String)
        n.Abrir(pagina)
        n.Enviar("btnIncluir")
        For i = 0 To campos.Length - 1 Step 2
            Assert.False(n.Desabilitado(campos(i)), campos(i) & " is disabled")
        Next
        n.Enviar("btnSalvar", campos)
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
    End Sub

    ' Bank "Banco <s>", agency "Ag <s>" and account "Conta <s>" of type 1; returns the account code.
    Public Function NovaConta(ByVal n As Navegador, ByVal s As String) As String
        Incluir(n, "CadBanco.aspx", "edtBcnDescricao", "Banco " & s)
        Incluir(n, "CadAgencia.aspx", "lstBcnCodigo", Codigo(n, "Banco " & s), "edtAgeDescricao", "Ag " & s)
        Incluir(n, "cadContaBanco.aspx", "lstageCodigo", Codigo(n, "Ag " & s), "lsttcocodigo", "1", "edtCbcDescricao", "Conta " & s)
        Return Codigo(n, "Conta " & s)
    End Function

    ' Employee "Func <8 hex>"; returns its code.
    Public Function NovoFuncionario(ByVal n As Navegador) As String
        Incluir(n, "CadFuncionario.aspx", "edtAluNome", Unico("Func "))
        Return Rotulo(n, "lblalucodigo")
    End Function

    ' Student with CPF 111 and RG 222; returns its code.
    Public Function NovoAluno(ByVal n As Navegador, ByVal nome As String) As String
        Incluir(n, "cadaluno.aspx", "edtAluNome", nome, "edtAluDataNasc", "03/05/2001", "edtAluCPF", "111", "edtAluRG", "222")
        Return Rotulo(n, "lblAluCodigo")
    End Function

    ' Signs in and includes on CadAReceber.aspx or cadapagar.aspx a title of 150,50 due 10/03/2031 on a new account and
    ' employee, the fields given on top. Returns {movement code, account code, employee code, s of the account's names}.
    Public Function NovoTitulo(ByVal n As Navegador, ByVal pagina As String, ParamArray campos() As String) As String()
        n.Entrar()
        Dim s = Unico(), conta = NovaConta(n, s), func = NovoFuncionario(n)
        n.Abrir(pagina)
        n.Enviar("btnIncluir")
        n.Evento("lstClsDescricao", "", "lstClsDescricao", "1")
        n.Enviar("btnSalvar", {"lstTicDescricao", "1", "lstFpgCodigo", "2", "lstfuncodigo", func, "lstconta", conta,
                 "edtRecDtVencimento", "10/03/2031", "edtRecVlrTotalRecebido", "150,50"}.Concat(campos).ToArray())
        Assert.Contains("O Registro foi Incluído com sucesso!", n.Alertas())
        Return {n.Valor("edtMovCodigo"), conta, func, s}
    End Function

    ' On a title page, opens the search panel and searches by the account.
    Public Sub Pesquisar(ByVal n As Navegador, ByVal conta As String)
        n.Enviar("btnPesquisar")
        n.Enviar("Button1", "lstPesConta", conta)
    End Sub

    ' Signs in; course "Curso <s>", its class "Turma <s>", account "Conta <s>", a salesperson and student "Aluno <s>" (s: 8 hex),
    ' then the student enrolled through cadalututurma for 150,50 due 10/02/2025.
    ' Returns {course, class, account, salesperson, student codes, s}.
    Public Function Matricular(ByVal n As Navegador) As String()
        Dim s = Unico()
        n.Entrar()
        Incluir(n, "cadCurso.aspx", "edtDescricao", "Curso " & s, "edtCargaHoraria", "40")
        Dim curso = Codigo(n, "Curso " & s)
        Incluir(n, "CadTurma.aspx", "lstCurCodigo", curso, "edtTurDescricao", "Turma " & s)
        Dim m = {curso, Codigo(n, "Turma " & s), NovaConta(n, s), NovoFuncionario(n), NovoAluno(n, "Aluno " & s), s}
        n.Abrir("cadalututurma.aspx?alucodigo=" & m(4))
        n.Enviar("btnIncluir")
        n.Evento("lstCurDescricao", "", "lstCurDescricao", curso)
        n.Enviar("btnSalvar", "lstTurCodigo", m(1), "lstFunCodigo", m(3), "lstFpgCodigo", "1", "lstConta", m(2),
                 "edtRecVlrTotalRecebido", "150,50", "edtRecDtVencimento", "10/02/2025")
        Return m
    End Function
End Module
