Imports System.Data
Imports system.Data.SqlClient
Imports system.Math
Imports System.EventArgs
Imports System.Web.UI.WebControls
Imports DaldaLin.webforms
Imports DaldaLin.Rotinas
Imports System

Public Class CadRecBoleto
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each request gets new instances of these helpers. RotinasDll holds the command that every
    ''' database routine below prepares with ExecSql and then opens through Comando.Connection.
    ''' </summary>
    Public webforms As webforms = New webforms
    Public RotinasDll As Rotinas = New Rotinas
    ''' <summary>
    ''' GravaRegistro, CarregaDbgrid and MOSTRADADOS all assign this field, and each new
    ''' ExecuteReader call replaces the previous reference.
    ''' </summary>
    Public dr As SqlDataReader '  create your reader after instantiating your command and connection objects.
    Public alertas As Alerta = New Alerta
    Public ClientScripts As ClientScripts = New ClientScripts
    Public menu As menu = New menu
    Public Validacao As validate = New validate
    Public util As Utilitario = New Utilitario
    Public xmlfile As xmlfile = New DaldaLin.xmlfile

    'DECLARAÇÃO DOS BOTÕES
    Public btnPesquisar As Button
    ''' <summary>
    ''' The buttons form two groups. The menu-driven botoes* functions switch Incluir, Excluir,
    ''' Alterar, Salvar, Cancelar and Pesquisar, while HabilitaBotoes and DesabilitaBotoes switch
    ''' Pagamento, Endereco, Matricula and Aluno, which lead to the student's other pages.
    ''' </summary>
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button
    Public btnPagamento As Button
    Public btnEndereco As Button
    Public btnMatricula As Button
    Public btnAluno As Button

#Region " Código gerado pelo Web Form Designer "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esta chamada de método
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This runs on every request, postbacks included, so the confirmation prompt stays
        ' attached to btnExcluir each time the page is rendered.
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        If Not IsPostBack Then

            ' The lists are filled and the buttons reset only on the first request. On postbacks
            ' the controls keep the state they had after the previous round trip.
            PopulaList()
            botoesCadastro() 'Desabilita os botões

            'Caso não seja PostBack, então iniciar carregando o formulário e seus componentes.
            DesabilitaCampos()
            DesabilitaBotoes()

            ' A missing query key gives Nothing, which VB compares as equal to an empty string. So
            ' an absent or '0' aluCodigo skips this block and leaves the student code to be typed
            ' into edtalucodigo.
            If ((Request.QueryString("aluCodigo") <> "") And (Request.QueryString("aluCodigo") <> "0")) Then
                ' The code is HTML-encoded before it goes into the label. Later routines send this
                ' label text as @AluCodigo and as the alucodigo value in redirect URLs.
                lblalucodigo.Text = Server.HtmlEncode(RTrim(Request.QueryString("aluCodigo")))
                edtalucodigo.Visible = False
                lblalucodigovisible.Visible = False
                hplink.Visible = False

                ' QueryString lookups ignore key case, so 'aluNOme' and 'aluNome' read the same
                ' key.
                If ((Request.QueryString("aluNOme") <> "") And (Request.QueryString("aluNome") <> "0")) Then
                    lblAluNome.Text = Server.HtmlEncode(Request.QueryString("aluNome"))
                End If
                CarregaDbgrid()
                HabilitaBotoes()
                lblstatus.Text = "Selecione Alguma Matricula deste Aluno para dar Baixa !"
            End If

        End If

        ' This is checked on every request. Whenever no student code is held, the manual entry
        ' box, its caption and the link are shown again, for example after a first load without
        ' aluCodigo.
        If RTrim(lblalucodigo.Text) = "" Then
            edtalucodigo.Visible = True
            lblalucodigovisible.Visible = True
            hplink.Visible = True
        End If


    End Sub

    '############### FUNÇÕES GERAIS #################
    'Função que converte uma string contendo um "t" ou um "f" em um valor lógico.
    Function ConvertFlag(ByVal flag) As Object
        ' Only 'F' or 'f' gives False. Any other text gives True, including the empty string Mid
        ' returns when the position is past the end of the flag string. For example,
        ' Mid('TTFTTFT', 3, 1) is 'F', so the button driven by position 3 would be disabled.
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function
    'FUNÇÃO DE TRATAMENTO BOTÕES EM ÁREA DE CADASTRO
    Function botoesCadastro()
        ' This is the resting state: every edit button is off, and only Pesquisar is set from the
        ' menu, using character 7 of GetBotoesCadastro (Mid counts from 1).
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function
    'FUNÇÃO QUE INIBE TODOS OS BOTÕES - UTILIZADO NO TRATAMENTO DE ERROS
    Function BotoesErro()
        ' CarregaDbgrid calls this when loading the grid fails, so every CRUD button ends up
        ' disabled, Pesquisar included.
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    'FUNÇÃO DE TRATAMENTO BOTÕES EM ÁREA DE MOSTRAR
    Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    'FUNÇÃO DE TRATAMENTO BOTÕES EM ÁREA DE MOSTRAR
    Function BotoesMostrar()
        ' After a grid row is chosen, Alterar follows character 2 and Pesquisar character 7 of
        ' GetBotoesMostrar, while Incluir, Excluir, Salvar and Cancelar stay off.
        btnIncluir.Enabled = False
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 2, 1))
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 7, 1))
    End Function
    'FUNÇÃO DE TRATAMENTO BOTÕES EM ÁREA DE SALVAR
    Function botoesSalvar()
        ' This is used while a record is being entered or edited. Salvar, Cancelar and Pesquisar
        ' follow characters 4, 5 and 7 of GetBotoesSalvar, and the other buttons stay off until a
        ' save or cancel calls botoesCadastro.
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 5, 1))
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 7, 1))
    End Function


    'ASSOCIA MENUS SECUNDÁRIOS
    Public Sub gotoAluno(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each navigation handler passes the current student code as alucodigo, so an empty label
        ' sends an empty parameter.
        Response.Redirect("cadAluno.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub

    Public Sub gotoEndereco(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadEnderecoAluno.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub

    Public Sub gotoMatricula(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadalututurma.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub

    Public Sub gotoPagamentAluno(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadrecboleto.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub

    Public Sub gotoDigitalizar(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("caddigialuno.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub


    ''' <summary>
    ''' This disables the same four navigation buttons that DesabilitaBotoes disables.
    ''' </summary>
    Public Sub MenuSecundario_Cadastro()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False


    End Sub

    ''' <summary>
    ''' Navigation to the student, address and enrolment pages is enabled, but btnPagamento stays
    ''' disabled, as in HabilitaBotoes.
    ''' </summary>
    Public Sub MenuSecundario_Liberado()
        btnAluno.Enabled = True
        btnEndereco.Enabled = True
        btnMatricula.Enabled = True
        btnPagamento.Enabled = False

    End Sub

    'ADIÇÃO DAS FUNÇÕES NESSE TRECHO
    '------------------------------
    '################ FUNÇÕES EVENTOS DE BOTÕES #################

    Public Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)

    End Sub
    'FUNÇÃO DE EVENTO DE INCLUIR: btnIncluirClick
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)

        ' This starts an insert. The 'I' flag makes GravaRegistro read back the new key.
        ' PopulaList runs before LimpaTela, so the lists are first rebound and then set back to
        ' value 0.
        lblstatus.Text = ""
        edtflagincatu.Text = "I" 'inclusão
        hABILITACAMPOS()
        botoesSalvar()
        PopulaList()
        LimpaTela()
        edtalucodigo.Visible = False
        lblalucodigovisible.Visible = False
        hplink.Visible = False
        ' The registration date is stamped as dd/MM/yyyy and is sent later as @MovDtCadastro.
        lbldatacadastro.text = String.Format("{0:dd/MM/yyyy}", Date.Now)

    End Sub
    'FUNÇÃO DE EVENTO DE ALTERAÇÃO: btnAlterarClick

    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' 'A' makes GravaRegistro report an alteration. The enabled fields keep their loaded
        ' values, and hABILITACAMPOS locks the payment fields again when the record is already
        ' paid.
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        'FLAG DE ALTERAÇÃO

        botoesSalvar()
        hABILITACAMPOS()

    End Sub


    'FUNÇÃO DE EVENTO DE EXCLUIR: btnExcluirClick
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        ' Clearing the flag ends any pending insert or alteration mode before the delete runs.
        edtflagincatu.Text = "" 'exclusão

        botoesCadastro()
        ' The grid, form and fields are refreshed only when ExcluiRegistro reports success. On
        ' failure it has already reloaded the record itself.
        If ExcluiRegistro() Then

            CarregaDbgrid()
            LimpaTela()
            DesabilitaCampos()
        End If

    End Sub

    'FUNÇÃO DE EVENTO DE ALTERAÇÃO: btnSalvarClick
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)

        ' validacampos builds the error text through Validacao, and the save goes ahead only if
        ' Validacao.Result is not -1 afterwards.
        validacampos()
        If Validacao.Result <> -1 Then
            ' After a successful save the grid is reloaded for the same student and the form
            ' returns to its resting state.
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DesabilitaCampos()
            End If
        End If

    End Sub


    'FUNÇÃO DE EVENTO DE PESQUISA: btnPesquisarClick

    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Rather than searching on this page, this goes back to the student page with pesquisa=0.
        Response.Redirect("cadaluno.aspx?alucodigo=" & lblalucodigo.Text & "&pesquisa=0")


    End Sub

    'FUNÇÃO DE EVENTO DE CANCELAR: btnCancelarClick

    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Cancelling discards unsaved edits by clearing the form, while the student code and the
        ' grid stay as they were.
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DesabilitaCampos()
        lblstatus.Text = "Selecione Alguma Matricula deste Aluno para dar Baixa !"
    End Sub


    '################ FUNÇÕES DO BANCO DE DADOS ##################


    'FUNÇÃO DE ALTERAÇÃO: GravaRegistro

    Function GravaRegistro() As Boolean

        ' One stored procedure handles both insert and update, and @FlagIncAtu ('I' or 'A') tells
        ' it which. Codes and amounts get 0 as the second argument of Validacao.nulo, dates get
        ' '01/01/1900', and flags get 'A', 'N' or 'I'. That date text matches the value
        ' MOSTRADADOS shows as an empty date.
        RotinasDll.ExecSql("banco", "stpWebGravaAlunoTurma", "StoredProcedure")

        ' @AltCodigo is taken from the hidden edtaltcodigo that MOSTRADADOS fills from
        ' lblAltCodigo, not from the label itself.
        RotinasDll.AddValue("@AltCodigo", Validacao.nulo(RTrim(edtaltcodigo.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@AluCodigo", Validacao.nulo(RTrim(lblalucodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@RecCodigo", Validacao.nulo(RTrim(Edtreccodigo.value), 0), SqlDbType.Int)
        ' SelectedItem is read directly, so each of these lists needs a selected entry; PopulaList
        ' sets one for every list it fills.
        RotinasDll.AddValue("@TurCodigo", Validacao.nulo(RTrim(lstTurCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbFlagSituacao.SelectedItem.Value, "A"), SqlDbType.Char)
        RotinasDll.AddValue("@FunCodigo", Validacao.nulo(RTrim(lstFunCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FpgCodigo", Validacao.nulo(RTrim(lstFpgCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovValor", Validacao.nulo(edtRecVlrTotalRecebido.Text, 0), SqlDbType.Money)     'edtRecVlrTotalRecebido é Movvalor
        RotinasDll.AddValue("@MovDtVencimento", Validacao.nulo(edtRecDtVencimento.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@CBCCODIGO", Validacao.nulo(RTrim(lstConta.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovDtCadastro", Validacao.nulo(RTrim(lbldatacadastro.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@MovDtPagamento", Validacao.nulo(RTrim(lbldtpag.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@MovDtCancelamento", Validacao.nulo(RTrim(lbldtcancelamento.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        ' @REBCODIGO, @tmoCodigo and @ticcodigo are fixed values on this page rather than form
        ' fields.
        RotinasDll.AddValue("@REBCODIGO", 0, SqlDbType.Int)    'CADRECBOLETO
        RotinasDll.AddValue("@MovCodigo", Validacao.nulo(edtmovcodigo.Value, 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovObservacoes", Validacao.nulo(edtmovobservacoes.Value, ""), SqlDbType.Char)
        RotinasDll.AddValue("@tmoCodigo", 1, SqlDbType.Int)
        RotinasDll.AddValue("@ticcodigo", 1, SqlDbType.Int)
        ' MovFlagBaixa comes from the lblpgtefetuado list, and 'S' is the value that
        ' RetornacLIENTE and hABILITACAMPOS treat as already paid.
        RotinasDll.AddValue("@MovFlagBaixa", Validacao.nulo(lblpgtefetuado.SelectedValue, "N"), SqlDbType.Char)
        RotinasDll.AddValue("@MovVlrJuros", Validacao.nulo(edtMovVlrJuros.Value, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovVlrEncargos", Validacao.nulo(edtMovVlrEncargos.Value, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovVlrDesconto", Validacao.nulo(edtMovVlrDesconto.Value, 0), SqlDbType.Money)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, "I"), SqlDbType.Char)
        RotinasDll.AddValue("@MovDtConciliacao", Validacao.nulo(RTrim(lbldtconciliacao.Text), "01/01/1900"), SqlDbType.SmallDateTime)

        Try

            RotinasDll.Comando.Connection.Open()

            dr = RotinasDll.Comando.ExecuteReader()

            ' The procedure is expected to return a row. When none comes back, the write is
            ' reported as failed and the function returns False.
            If dr.Read Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    'para armazenar o valor do ultimo codigo inserido em campos hidden e usá-lo no form.
                    lblAltCodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                ' Assigning to the function name sets the return value. Any path that skips this
                ' line, including the Catch, returns the Boolean default, False.
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If

        Catch ex As System.Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' Because the close comes after the Try/Catch, the connection is released both on success
        ' and after a caught exception.
        RotinasDll.Comando.Connection.Close()
    End Function

    'FUNÇÃO DE EXCLUSÃO: ExcluiRegistro

    Function ExcluiRegistro() As Boolean

        ' A delete needs a selected record; an empty or '0' key only raises an alert and returns
        ' False. Not binds after the comparison, so the test reads Not (text = '0').
        If RTrim(lblAltCodigo.Text) <> "" And Not lblAltCodigo.Text = "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiAlunoTurma", "StoredProcedure")
            'Adiciona os parâmetros para o SP a ser executado.
            RotinasDll.AddValue("@AltCodigo", lblAltCodigo.Text, SqlDbType.Int)
            Try
                'Abre conexão
                RotinasDll.Comando.Connection.Open()
                'Executa o SP
                RotinasDll.Comando.ExecuteReader()
                ' Success is assumed as soon as ExecuteReader returns without throwing; the number
                ' of rows affected is not checked.
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As System.Exception
                'Se ocorrer algum erro, imprime mensagem abaixo.
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' On failure the record is read again, so the form shows the stored values.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Matrícula Aluno não selecionada!")
        End If
    End Function
    Public Sub PopulaList()
        ' Each list is rebound from the database, given a leading entry through InserirList and
        ' set to value 0, which validacampos treats as nothing chosen. Because every list is
        ' rebound here, callers such as MOSTRADADOS must call this before setting SelectedValue.
        RotinasDll.ShowList("SELECT curCodigo, curDescricao FROM curso  ORDER BY curDescricao", "banco", lstCurDescricao, "curDescricao", "curCodigo")
        RotinasDll.InserirList(lstCurDescricao, "Curso", 0)
        lstCurDescricao.SelectedValue = 0
        '============ LISTA FORMA DE PAGAMENTO ===========
        RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgCodigo, "fpgDescricao", "fpgcodigo")
        RotinasDll.InserirList(lstFpgCodigo, "Selecione uma opção", 0)
        lstFpgCodigo.SelectedValue = 0
        '============ CARREGA FUNCIONARIO ===========
        RotinasDll.ShowList("SELECT alucodigo , alunome FROM cadastro where tcadcodigo <> 1 ORDER BY alunome", "banco", lstFunCodigo, "alunome", "alucodigo")
        RotinasDll.InserirList(lstFunCodigo, "Selecione uma opção", 0)
        lstFunCodigo.SelectedValue = 0
        '============ CARREGA CONTA ===========
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstConta, "desc", "codigo")
        RotinasDll.InserirList(lstConta, "Selecione uma opção", 0)
        lstConta.SelectedValue = 0
        '=========================================
        RotinasDll.InserirList(lstTurCodigo, "Turma", 0)
        lstTurCodigo.SelectedValue = 0

    End Sub
    'FUNÇÃO CARGA DE REGISTRO NO DBGRID: CarregaDbgrid
    Sub CarregaDbgrid()
        ' Nothing happens while the grid is hidden. The reader is bound directly as the
        ' DataSource, so DataBind has to finish before the connection is closed below.
        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraAlunoTurmaDataGrid", "StoredProcedure")
            RotinasDll.AddValue("@AluCodigo", Validacao.nulo(lblalucodigo.Text, 0), SqlDbType.Int)
            Try
                'Abre conexão
                RotinasDll.Comando.Connection.Open()
                'Executa SP e carrega o reader de retorno
                dr = RotinasDll.Comando.ExecuteReader()
                'Carrega o reader na Grid
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As System.Exception
                'Se ocorrer algum erro, imprime mensagem abaixo.
                ClientScripts.ClientAlert(ex.Message)
                ' A load error leaves every CRUD button disabled.
                BotoesErro()
            End Try
            ' The connection is closed only if it is still open, so this step also works when Open
            ' itself threw.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                'Fecha conexão aberta acima.
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub
    'FUNÇÃO RETORNA MATRÍCULA SELECIONADA ATRAVÉS DA DBGRID: RetornacLIENTE

    Public Sub RetornacLIENTE(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' This is the grid command handler: cell 0 of the clicked row holds the record key and
        ' cell 1 the student name. Appending ' ' and then calling RTrim turns missing text into an
        ' empty string.
        lblstatus.Text = ""
        lblAltCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")   'SQL VAI RETORNAR  ALTCODIGO FIXO
        lblAluNome.Text = RTrim(e.Item.Cells(1).Text & " ")
        ' MOSTRADADOS loads the row before buttons and field states are set, so the paid check
        ' below sees the loaded MovFlagBaixa.
        MOSTRADADOS()
        BotoesMostrar()
        DesabilitaCampos()
        edtalucodigo.Visible = False
        lblalucodigovisible.Visible = False
        hplink.Visible = False
        ''****** Se já tem pagamento(Baixa), não pode modificar ********
        If lblpgtefetuado.SelectedItem.Value = "S" Then
            lblpgtefetuado.Enabled = False
            lstConta.Enabled = False
            edtRecVlrTotalRecebido.Enabled = False
            lblstatus.Text = "Pagamento já efetuado."
        End If
    End Sub
    Public Sub MOSTRADADOS()

        ' This runs only with a record key other than empty or '0'.
        If Not (RTrim(lblAltCodigo.Text) = "") And Not (RTrim(lblAltCodigo.Text) = "0") Then
            RotinasDll.ExecSql("banco", "StpWebMostraAlunoTurma", "StoredProcedure")
            RotinasDll.AddValue("@AltCodigo", lblAltCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.Read Then

                    ' The key is copied into the hidden field that GravaRegistro sends as
                    ' @AltCodigo.
                    edtaltcodigo.Value = lblAltCodigo.Text
                    ' PopulaList resets every list first, and the record's values are then
                    ' selected among the freshly bound items.
                    PopulaList()
                    ' Appending ' ' and then calling RTrim turns a DBNull column into an empty
                    ' string and trims the padding from char columns.
                    lstCurDescricao.SelectedValue = RTrim(dr("CURcodigo") & " ")
                    ' The turma list is rebuilt for the record's course before its turma is
                    ' selected, with the row's course code placed directly in the query text.
                    RotinasDll.ShowList("SELECT turcodigo , turdescricao FROM turma where curcodigo=" & RTrim(dr("CURcodigo") & " ") & "   ORDER BY turdescricao", "banco", lstTurCodigo, "turDescricao", "turcodigo")
                    lstTurCodigo.SelectedValue = RTrim(dr("TurCodigo") & " ")
                    edtRecVlrTotalRecebido.Text = RTrim(dr("MovValor") & " ")
                    lblalucodigo.Text = RTrim(dr("AluCodigo") & " ")
                    lblRecCodigo.Text = RTrim(dr("RecCodigo") & " ")
                    lblpgtefetuado.SelectedValue = RTrim(dr("MovFlagBaixa") & " ")
                    Edtreccodigo.value = RTrim(dr("reccodigo") & " ")
                    edtmovcodigo.value = RTrim(dr("movcodigo") & " ")
                    edtRecVlrTotalRecebido.Text = RTrim(dr("MovValor") & " ")
                    edtMovVlrDesconto.value = RTrim(dr("MovVlrDesconto") & " ")
                    edtmovobservacoes.value = RTrim(dr("movobservacoes") & " ")
                    edtMovVlrJuros.value = RTrim(dr("MovVlrJuros") & " ")
                    edtMovVlrEncargos.value = RTrim(dr("MovVlrEncargos") & " ")
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao")) 'letra "A"
                    lstFunCodigo.SelectedValue = RTrim(dr("FunCodigo"))
                    lstFpgCodigo.SelectedValue = RTrim(dr("FpgCodigo"))
                    lstConta.SelectedValue = RTrim(dr("CBCCODIGO"))
                    ' '01/01/1900' is the text GravaRegistro sends for an empty date, so a date
                    ' that reads back as that text is shown blank.
                    If Not (RTrim(dr("MovDtVencimento") & " ")) = "01/01/1900" Then
                        edtRecDtVencimento.Text = RTrim(dr("MovDtVencimento") & " ")
                    Else
                        edtRecDtVencimento.Text = ""
                    End If
                    If Not (RTrim(dr("MovDtCadastro") & " ")) = "01/01/1900" Then
                        lbldatacadastro.text = RTrim(dr("MovDtCadastro") & " ")
                    Else
                        lbldatacadastro.Text = ""
                    End If

                    If Not (RTrim(dr("MovDtPagamento") & " ")) = "01/01/1900" Then
                        lbldtpag.text = RTrim(dr("MovDtPagamento") & " ")
                    Else
                        lbldtpag.Text = ""
                    End If

                    If Not (RTrim(dr("MovDtCancelamento") & " ")) = "01/01/1900" Then
                        lbldtcancelamento.text = RTrim(dr("MovDtCancelamento") & " ")
                    Else
                        lbldtcancelamento.Text = ""
                    End If

                    If Not (RTrim(dr("movdtconciliacao") & " ")) = "01/01/1900" Then
                        lbldtconciliacao.text = RTrim(dr("movdtconciliacao") & " ")
                    Else
                        lbldtconciliacao.Text = ""
                    End If
                Else
                    ' When no row exists for the key, the alert is shown and the form keeps its
                    ' previous contents.
                    ClientScripts.ClientAlert("Matrícula do Aluno Turma Não Encontrado")
                End If
            Catch ex As System.Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub
    ''' <summary>
    ''' All 17 data controls are locked, course and turma included.
    ''' </summary>
    Public Sub DESABILITACAMPOS()
        lblAltCodigo.Enabled = False
        lblalucodigo.Enabled = False
        lblRecCodigo.Enabled = False
        lblAluNome.Enabled = False
        lstCurDescricao.Enabled = False
        lstTurCodigo.Enabled = False
        rdbFlagSituacao.Enabled = False
        lstFunCodigo.Enabled = False
        lstFpgCodigo.Enabled = False
        lblpgtefetuado.Enabled = False
        edtRecVlrTotalRecebido.Enabled = False
        edtRecDtVencimento.Enabled = False
        lstConta.Enabled = False
        lbldatacadastro.Enabled = False
        lbldtpag.Enabled = False
        lbldtconciliacao.Enabled = False
        lbldtcancelamento.Enabled = False
    End Sub
    ''' <summary>
    ''' The data fields are unlocked for editing, but lstCurDescricao and lstTurCodigo are not
    ''' touched, so course and turma stay as DESABILITACAMPOS left them.
    ''' </summary>
    Public Sub hABILITACAMPOS()
        lblAltCodigo.Enabled = True
        lblalucodigo.Enabled = True
        lblRecCodigo.Enabled = True
        lblAluNome.Enabled = True
        rdbFlagSituacao.Enabled = True
        lstFunCodigo.Enabled = True
        lstFpgCodigo.Enabled = True
        lblpgtefetuado.Enabled = True
        edtRecVlrTotalRecebido.Enabled = True
        edtRecDtVencimento.Enabled = True
        lstConta.Enabled = True
        lbldatacadastro.Enabled = True
        lbldtpag.Enabled = True
        lbldtconciliacao.Enabled = True
        lbldtcancelamento.Enabled = True
        ' SelectedItem is read here, so lblpgtefetuado must have a selection whenever this runs.
        If lblpgtefetuado.SelectedItem.Value = "S" Then
            lblpgtefetuado.Enabled = False
            lstConta.Enabled = False
            edtRecVlrTotalRecebido.Enabled = False
            lblstatus.Text = "Pagamento já efetuado."
        End If
    End Sub
    ''' <summary>
    ''' Only the record key, the selections and the payment fields are cleared. The student code and
    ''' name, course, turma, observations and hidden fields are kept, so the student context
    ''' survives a cancel or a save.
    ''' </summary>
    Public Sub LimpaTela()
        lblAltCodigo.text = ""
        lblRecCodigo.Text = ""
        lstFunCodigo.SelectedValue = 0
        lstFpgCodigo.SelectedValue = 0
        lstConta.SelectedValue = 0
        edtRecVlrTotalRecebido.Text = ""
        edtRecDtVencimento.Text = ""
        lbldatacadastro.Text = ""
        lbldtpag.Text = "" 'apropriação Dt.pagamento.
        lbldtconciliacao.Text = ""
        lbldtcancelamento.Text = ""
    End Sub
    '############ Validação de campos do formulário de cadastro
    Public Sub validacampos()
        'verifica se a lista foi selecionada
        'conta
        Dim conta As String
        ' Each list is mapped to '' when its selected value is 0 and to 'certo' otherwise, so the
        ' same 'nulo' check used for text fields can flag a list left unchosen. Because of CDbl,
        ' '0' and '0.0' both count as unchosen.
        If CDbl(lstConta.SelectedItem.Value) = 0 Then
            conta = ""
        Else
            conta = "certo"
        End If
        'Curso
        Dim curso As String
        If CDbl(lstCurDescricao.SelectedItem.Value) = 0 Then
            curso = ""
        Else
            curso = "certo"
        End If
        'Turma
        Dim turma As String
        If CDbl(lstTurCodigo.SelectedItem.Value) = 0 Then
            turma = ""
        Else
            turma = "certo"
        End If

        'Funcionário
        Dim func As String
        If CDbl(lstFunCodigo.SelectedItem.Value) = 0 Then
            func = ""
        Else
            func = "certo"
        End If
        'FormaPagamento
        Dim formapgto As String
        If CDbl(lstFpgCodigo.SelectedItem.Value) = 0 Then
            formapgto = ""
        Else
            formapgto = "certo"
        End If

        ' VB does not treat \n as an escape, so those two characters pass into the message exactly
        ' as written.
        Dim msg As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n" 'Declara a variável com o cabeçalho das mensagens de erro

        Validacao.allvalidator(lblalucodigo.text, "nulo", "Aluno", "", msg)
        Validacao.allvalidator(edtRecDtVencimento.Text, "nulo", "Data de Vencimento", "", msg)
        Validacao.allvalidator(edtRecVlrTotalRecebido.Text, "nulo", "Valor", "", msg)
        Validacao.allvalidator(formapgto, "nulo", "Forma Pagamento", "", msg)
        Validacao.allvalidator(func, "nulo", "Funcionário", "", msg)
        Validacao.allvalidator(turma, "nulo", "Turma", "", msg)
        Validacao.allvalidator(curso, "nulo", "Curso", "", msg)
        Validacao.allvalidator(conta, "nulo", "Conta", "", msg)
        ' Only this last call passes 'finaliza', and it checks the course value a second time.
        ' btnSalvarClick reads Validacao.Result after this sequence.
        Validacao.allvalidator(lstCurDescricao.SelectedValue, "nulo", "CURSO", "finaliza", msg)

    End Sub


    ''' <summary>
    ''' With a student code present, the four navigation buttons are made visible, and payment is
    ''' shown but disabled. Otherwise all four are disabled without changing their visibility.
    ''' </summary>
    Sub HabilitaBotoes()
        If (RTrim(lblalucodigo.Text) <> "") And (RTrim(lblalucodigo.Text) <> "0") Then
            btnEndereco.Visible = True
            btnMatricula.Visible = True
            btnAluno.Visible = True
            btnPagamento.Visible = True
            btnAluno.Enabled = True
            btnEndereco.Enabled = True
            btnMatricula.Enabled = True
            btnPagamento.Enabled = False
        Else
            DesabilitaBotoes()
        End If
    End Sub
    Sub DesabilitaBotoes()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub
    Private Sub lstCurDescricao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reloading the turmas each time the course changes keeps the turma list tied to the
        ' chosen course.
        populaturma()
    End Sub
    Sub populaturma()
        ' Course value 0 means the leading entry is chosen, so an alert is shown instead.
        ' Otherwise the course code is placed in the query text, and the list gets a 'Selecione
        ' uma Turma' entry and is set to value 0, which validacampos rejects.
        If (Not CDbl(lstCurDescricao.SelectedItem.Value) = 0) And (Not lstCurDescricao.SelectedItem.Value = "") Then
            RotinasDll.ShowList("SELECT turcodigo , turdescricao FROM turma where curcodigo=" & Validacao.nulo(lstCurDescricao.SelectedItem.Value, 0) & "   ORDER BY turdescricao", "banco", lstTurCodigo, "turDescricao", "turcodigo")
            RotinasDll.InserirList(lstTurCodigo, "Selecione uma Turma", 0)
            lstTurCodigo.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma curso para poder selecionar a turma !")
        End If
    End Sub

    Private Sub edtalucodigo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edtalucodigo.TextChanged
        ' AndAlso short-circuits, so CDbl only runs on numeric text. '12' loads the grid for
        ' student 12, while '', 'abc' or '0' only raise the alert.
        If (Not edtalucodigo.Text = "") AndAlso IsNumeric(edtalucodigo.Text) AndAlso Not (CDbl(edtalucodigo.Text) = 0) Then
            lblalucodigo.Text = edtalucodigo.Text
            ' The grid is loaded before the buttons are enabled, and the entry box is then hidden,
            ' so from here on only the label shows the student code.
            CarregaDbgrid()
            HabilitaBotoes()
            edtalucodigo.Visible = False
            lblalucodigovisible.Visible = False
            hplink.Visible = False

        Else
            ClientScripts.ClientAlert("Informe o codigo do aluno que você deseja visualizar a matricula e pressione TAB !")
        End If
    End Sub
End Class
