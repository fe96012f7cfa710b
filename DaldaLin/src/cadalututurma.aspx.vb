' Edits a student's enrollments in course classes, each with its payment details: value, due date,
' payment method, responsible person and bank account. The student code arrives in the query
' string or is typed into edtalucodigo, and lblalucodigo then holds it. CarregaDbgrid lists that
' student's enrollments. Clicking a row runs RetornacLIENTE and MOSTRADADOS, which load one record
' into the form and into hidden inputs. Incluir and Alterar put "I" or "A" into edtflagincatu and
' unlock the fields; Salvar runs validacampos and then GravaRegistro, which sends everything to
' one stored procedure for both insert and update. Each database step builds its own command on
' RotinasDll and shares the dr reader field, while button states come from character positions in
' permission strings supplied by menu.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports library
Imports alertas
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports menudll
Imports showdialog
Public Class CadAluTurma
    Inherits System.Web.UI.Page

    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lstTurCodigo As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Current student code, read by CarregaDbgrid, GravaRegistro, the redirects and
    ''' HabilitaBotoes. It is set from the query string, the typed code box or a loaded record, and
    ''' Page_Load shows the manual entry controls again whenever it is blank.
    ''' </summary>
    Protected WithEvents lblalucodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents lstFunCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents lstFpgCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecDtVencimento As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecVlrTotalRecebido As System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents lbldatacadastro As System.Web.UI.WebControls.Label
    Protected WithEvents lbldtcancelamento As System.Web.UI.WebControls.Label
    Protected WithEvents lbldtpag As System.Web.UI.WebControls.Label
    Protected WithEvents lblpgtefetuado As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents lstConta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblperiodo As System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents lbldtconciliacao As System.Web.UI.WebControls.Label
    Protected WithEvents lblRecCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Hidden7 As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' These hidden inputs, down to edtMovVlrDesconto, are filled by MOSTRADADOS and travel with
    ''' the postback, so GravaRegistro can send the stored values back with the save.
    ''' </summary>
    Protected WithEvents Edtreccodigo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtaltcodigo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtmovcodigo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtmovobservacoes As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtMovVlrJuros As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtMovVlrEncargos As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtMovVlrDesconto As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Key of the enrollment on screen. It is set from the clicked grid row or from the insert
    ''' result and cleared by LimpaTela; ExcluiRegistro and MOSTRADADOS act only when it is neither
    ''' blank nor "0".
    ''' </summary>
    Protected WithEvents lblAltCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents lblAluNome As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Course list; a change refills lstTurCodigo through populaturma, so the class list reflects
    ''' one course at a time.
    ''' </summary>
    Protected WithEvents lstCurDescricao As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Manual entry box for the student code, used when the page opens without one;
    ''' edtalucodigo_TextChanged takes the typed value.
    ''' </summary>
    Protected WithEvents edtalucodigo As System.Web.UI.WebControls.TextBox
    Protected WithEvents hplink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblalucodigovisible As System.Web.UI.WebControls.Label

    Public webforms As New webforms
    ''' <summary>
    ''' Every database call here follows the same pattern: execsql and AddValue prepare the command,
    ''' then the calling method opens RotinasDll.Comando.Connection, executes and closes it.
    ''' </summary>
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Reader shared by GravaRegistro, CarregaDbgrid and MOSTRADADOS; each call replaces the
    ''' previous value.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

    ''' <summary>
    ''' The first six are the main buttons, switched per mode by the Botões region; the last four
    ''' form the secondary menu handled by HabilitaBotoes and DesabilitaBotoes.
    ''' </summary>
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button
    Public btnPagamento As Button
    Public btnEndereco As Button
    Public btnMatricula As Button
    Public btnAluno As Button

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()


    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?") 'Exibe confirmação de exclusão.

        ' First request only: the lists get their 0 prompts, the buttons start in their initial
        ' state, the fields are read-only and the secondary menu stays off until a student is
        ' known.
        If Not IsPostBack Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()
            DesabilitaBotoes()

            ' A code other than blank or "0" preselects the student. It is HTML-encoded into
            ' lblalucodigo, the manual entry is hidden and the enrollments are listed; for example
            ' ?alucodigo=42 lists student 42. QueryString lookups ignore case, so the lowercase
            ' alucodigo used by the redirects matches too.
            If Request.QueryString("aluCodigo") <> "" And Request.QueryString("aluCodigo") <> "0" Then
                lblalucodigo.Text = Server.HtmlEncode(RTrim(Request.QueryString("aluCodigo")))
                edtalucodigo.Visible = False
                lblalucodigovisible.Visible = False
                hplink.Visible = False
                ' The name is optional; "aluNOme" and "aluNome" read the same key because lookups
                ' ignore case.
                If Request.QueryString("aluNOme") <> "" And Request.QueryString("aluNome") <> "0" Then
                    lblAluNome.Text = Server.HtmlEncode(Request.QueryString("aluNome"))
                End If
                CarregaDbgrid()
                HabilitaBotoes()
            End If
        End If
        ' Runs on every request, before any click handler does, so the entry box returns whenever
        ' no student is set, yet a handler can still hide it for that response.
        If RTrim(lblalucodigo.Text) = "" Then
            edtalucodigo.Visible = True
            lblalucodigovisible.Visible = True
            hplink.Visible = True
        End If

    End Sub

#Region "Botões"
    'Converte flag f p falso e v pra verdadeiro
    Function ConvertFlag(ByVal flag)
        ' Only "F" or "f" gives False; any other text gives True, including the "" that Mid
        ' returns when the permission string is shorter than the position asked for.
        If UCase(flag) = "F" Then
            ConvertFlag = False
        Else
            ConvertFlag = True
        End If
    End Function
    'Mostra configuração botões 
    Function botoesCadastro()

        ' Each button reads one character of a menu permission string: position 1 Incluir, 2
        ' Alterar, 3 Excluir, 4 Salvar, 5 Cancelar, 7 Pesquisar, the same mapping used by
        ' BotoesMostrar and botoesSalvar. For example, a "F" at position 1 disables Incluir, while
        ' any other character at position 7 enables Pesquisar.
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function
    ''' <summary>
    ''' Called when the enrollment grid fails to load; every main button goes off whatever the
    ''' permissions say.
    ''' </summary>
    Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Same effect as BotoesErro: all six main buttons off.
    ''' </summary>
    Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Show state after a record is loaded: Incluir, Alterar, Excluir and Pesquisar follow
    ''' positions 1, 2, 3 and 7, while Salvar and Cancelar stay off because nothing is being edited.
    ''' </summary>
    Function BotoesMostrar()
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 7, 1))
    End Function
    ''' <summary>
    ''' Edit state: only Salvar, Cancelar and Pesquisar can be on, from positions 4, 5 and 7, so no
    ''' insert or delete can start during an edit.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 7, 1))
    End Function
#End Region

#Region "EVENTOS DOS MENUS SECUNDÁRIOS"
    ''' <summary>
    ''' Each secondary target gets the current student code, so the other page opens on the same
    ''' student.
    ''' </summary>
    Sub gotoAluno(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadAluno.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub
    Sub gotoEndereco(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadEnderecoAluno.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub
    Sub gotoMatricula(ByVal sender As Object, ByVal e As EventArgs)
        ' Leads back to this page, which is why MenuSecundario_Liberado and HabilitaBotoes keep
        ' btnMatricula disabled here.
        Response.Redirect("cadalututurma.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub
    Sub gotoPagamentAluno(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadrecboleto.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub

    Sub gotoDigitalizar(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("caddigialuno.aspx?alucodigo=" & lblalucodigo.Text)
    End Sub

    Sub MenuSecundario_Cadastro()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub
    Sub MenuSecundario_Liberado()
        btnAluno.Enabled = True
        btnEndereco.Enabled = True
        btnMatricula.Enabled = False
        btnPagamento.Enabled = True
    End Sub

#End Region

    Sub gotosair(ByVal obj As Object, ByVal e As EventArgs) 'Botão sair do Cadastro.
    End Sub
    Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs) 'Botão Incluir do Cadastro. 
        lblstatus.Text = ""
        edtflagincatu.Text = "I" 'Carrega a flag "I" de inclusão no campo que pega o flagincatu (oculto), para verificar no sp se é inclusão ou atualização.
        hABILITACAMPOS()
        botoesSalvar()
        ' Refilling the lists drops any selection left from a previously shown record before
        ' LimpaTela resets the form.
        PopulaList()
        LimpaTela()
        ' The new enrollment belongs to the student in lblalucodigo, which LimpaTela leaves alone,
        ' so the code box is hidden and the student cannot change during the insert.
        edtalucodigo.Visible = False
        lblalucodigovisible.Visible = False
        hplink.Visible = False
        ' Set after LimpaTela, which blanks lbldatacadastro; the date goes in day/month/year form
        ' with two digits each for day and month, and is sent as @MovDtCadastro on save.
        lbldatacadastro.Text = String.Format("{0:dd/MM/yyyy}", DateTime.Now)
    End Sub 'Botão Incluir do Cadastro.
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs) 'Botão Alterar do Cadastro. 
        lblstatus.Text = ""
        edtflagincatu.Text = "A" 'Carrega a flag "A" de alteração no campo que pega o flagincatu (oculto), para verificar no sp se é inclusão ou atualização.
        ' The fields keep the loaded record and edtaltcodigo still holds its key from MOSTRADADOS,
        ' so the save updates that enrollment.
        botoesSalvar()
        hABILITACAMPOS()
    End Sub 'Botão Alterar do Cadastro.
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs) 'Botão Excluir Cadastro.
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        ' The buttons return to the start state before the delete, whatever its outcome; only a
        ' successful delete also reloads the grid and clears the form.
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
            DESABILITACAMPOS()
        End If
    End Sub 'Botão Excluir Cadastro.
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs) ' Botão Salvar do Cadastro.
        ' The save goes ahead only when Validacao.Result is not -1 after validacampos. On success
        ' the grid is reloaded to show the new or changed enrollment, and the form goes back to
        ' the start state.
        validacampos()
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
            End If
        End If
    End Sub 'Botão Salvar do Cadastro.
    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs) 'Botão de pesquisa do Cadastro.
        ' Search happens on the student page; the current code and pesquisa=0 are passed along.
        Response.Redirect("cadaluno.aspx?alucodigo=" & lblalucodigo.Text & "&pesquisa=0")

    End Sub 'Botão de pesquisa do Cadastro.
    Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs) 'Botão cancelar da alteração e Inclusão.
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub 'Botão cancelar da alteração e Inclusão.

    Function GravaRegistro() As Boolean 'Inclui e Atualiza.

        'Preenche os parêmtros do stored procedure (SP).
        RotinasDll.execsql("banco", "stpWebGravaAlunoTurma", "StoredProcedure")
        ' @AltCodigo, @RecCodigo, @MovCodigo and the interest, charges, discount and observation
        ' parameters come from the hidden inputs filled by MOSTRADADOS, so an update resends the
        ' stored values.
        RotinasDll.AddValue("@AltCodigo", Validacao.nulo(RTrim(edtaltcodigo.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@AluCodigo", Validacao.nulo(RTrim(lblalucodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@RecCodigo", Validacao.nulo(RTrim(Edtreccodigo.Value), 0), SqlDbType.Int)
        ' Each list's SelectedItem is read directly; a list left on its prompt carries the value 0
        ' that PopulaList gave that prompt.
        RotinasDll.AddValue("@TurCodigo", Validacao.nulo(RTrim(lstTurCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbFlagSituacao.SelectedItem.Value, "A"), SqlDbType.Char)
        RotinasDll.AddValue("@FunCodigo", Validacao.nulo(RTrim(lstFunCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FpgCodigo", Validacao.nulo(RTrim(lstFpgCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovValor", Validacao.nulo(edtRecVlrTotalRecebido.Text, 0), SqlDbType.Money)

        ' The date parameters give "01/01/1900" as the second argument to Validacao.nulo, the same
        ' text that MOSTRADADOS turns back into a blank field.
        RotinasDll.AddValue("@MovDtVencimento", Validacao.nulo(edtRecDtVencimento.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@CBCCODIGO", Validacao.nulo(RTrim(lstConta.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovDtCadastro", Validacao.nulo(RTrim(lbldatacadastro.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@MovDtPagamento", Validacao.nulo(RTrim(lbldtpag.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@MovDtCancelamento", Validacao.nulo(RTrim(lbldtcancelamento.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        ' From this page @REBCODIGO is always 0, and @tmoCodigo and @ticcodigo are always 1.
        RotinasDll.AddValue("@REBCODIGO", 0, SqlDbType.Int)
        RotinasDll.AddValue("@MovCodigo", Validacao.nulo(edtmovcodigo.Value, 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovObservacoes", Validacao.nulo(edtmovobservacoes.Value, ""), SqlDbType.Char)
        RotinasDll.AddValue("@tmoCodigo", 1, SqlDbType.Int)
        RotinasDll.AddValue("@ticcodigo", 1, SqlDbType.Int)
        RotinasDll.AddValue("@MovFlagBaixa", Validacao.nulo(lblpgtefetuado.Text, "N"), SqlDbType.Char)
        RotinasDll.AddValue("@MovVlrJuros", Validacao.nulo(edtMovVlrJuros.Value, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovVlrEncargos", Validacao.nulo(edtMovVlrEncargos.Value, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovVlrDesconto", Validacao.nulo(edtMovVlrDesconto.Value, 0), SqlDbType.Money)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, "I"), SqlDbType.Char)
        RotinasDll.AddValue("@MovDtConciliacao", Validacao.nulo(RTrim(lbldtconciliacao.Text), "01/01/1900"), SqlDbType.SmallDateTime)

        ' Close runs after the Try block, both when the call succeeds and when an exception is
        ' caught.
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()

            ' A returned row means success; on insert its Codigo column is the new enrollment key.
            If dr.Read() Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblAltCodigo.Text = dr("Codigo") 'Pega a chave primária retornada para exibir ao usuário.
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        RotinasDll.Comando.Connection.Close()
    End Function 'Inclui e Atualiza.

    ''' <summary>
    ''' Deletes only when an enrollment is selected, and returns True only if the procedure ran
    ''' without an exception; otherwise the result stays False.
    ''' </summary>
    Function ExcluiRegistro() As Boolean 'Exclui
        If RTrim(lblAltCodigo.Text) <> "" And lblAltCodigo.Text <> "0" Then 'Se existir uma matrícula a ser excluída.

            RotinasDll.execsql("banco", "stpWebExcluiAlunoTurma", "StoredProcedure")
            RotinasDll.AddValue("@AltCodigo", lblAltCodigo.Text, SqlDbType.Int)

            Try 'testa conexão com o banco de dados.
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' After a failed delete the record is reloaded, so the form still shows what
                ' remains stored.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Matrícula Aluno não selecionada!")
        End If
    End Function 'Exclui


    ''' <summary>
    ''' Refills all five lists. Every list gets a prompt with value 0 and is left on it;
    ''' validacampos tests for that 0 and LimpaTela selects it. lstTurCodigo gets only the prompt
    ''' because its classes depend on the chosen course, which populaturma or MOSTRADADOS supplies.
    ''' </summary>
    Sub PopulaList()
        RotinasDll.showList("SELECT curCodigo, curDescricao FROM curso  ORDER BY curDescricao", "banco", lstCurDescricao, "curDescricao", "curCodigo")
        RotinasDll.inserirList(lstCurDescricao, "Selecione um curso", 0)
        lstCurDescricao.SelectedValue = 0
        'forma de pagamento
        RotinasDll.showList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgCodigo, "fpgDescricao", "fpgcodigo")
        RotinasDll.inserirList(lstFpgCodigo, "Selecione uma opção", 0)
        lstFpgCodigo.SelectedValue = 0
        'responsavel comercial
        RotinasDll.showList("SELECT alucodigo , alunome FROM cadastro where tcadcodigo <> 1 ORDER BY alunome", "banco", lstFunCodigo, "alunome", "alucodigo")
        RotinasDll.inserirList(lstFunCodigo, "Selecione uma opção", 0)
        lstFunCodigo.SelectedValue = 0
        'conta
        RotinasDll.showList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstConta, "desc", "codigo")
        RotinasDll.inserirList(lstConta, "Selecione uma opção", 0)
        lstConta.SelectedValue = 0

        RotinasDll.inserirList(lstTurCodigo, "Selecione um Curso", 0)
        lstTurCodigo.SelectedValue = 0


    End Sub
    ''' <summary>
    ''' Acts only while the grid is visible. The reader is bound straight to DgPesquisa, and
    ''' RetornacLIENTE later expects the enrollment key in cell 0 and the name in cell 1 of each
    ''' row.
    ''' </summary>
    Sub CarregaDbgrid() 'Lista as Matrículas do Aluno.
        If DgPesquisa.Visible = True Then
            RotinasDll.execsql("banco", "StpWebMostraAlunoTurmaDataGrid", "StoredProcedure")
            RotinasDll.AddValue("@AluCodigo", Validacao.nulo(lblalucodigo.Text, 0), SqlDbType.Int)
            Try ' Testa conexão com o banco de dados e lista as matrículas do aluno.
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()

            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                ' A failed load turns off every main button through BotoesErro.
                BotoesErro()
            End Try

            ' Closed only when open, because the failure may have come from Open itself.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub 'Lista as Matrículas do Aluno.
    ''' <summary>
    ''' Handles a command from a grid row: takes that row's enrollment key and name, loads the full
    ''' record, then shows it read-only with the show-state buttons and the manual code entry
    ''' hidden.
    ''' </summary>
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) 'Monta a exibição do registro pesquisado.
        lblstatus.Text = ""
        ' Appending a space before RTrim always yields a string with trailing spaces removed.
        lblAltCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        lblAluNome.Text = RTrim(e.Item.Cells(1).Text & " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
        edtalucodigo.Visible = False
        lblalucodigovisible.Visible = False
        hplink.Visible = False
    End Sub 'Monta a exibição do registro pesquisado.


    ''' <summary>
    ''' Loads the enrollment named by lblAltCodigo into the visible fields and the hidden inputs;
    ''' nothing happens while the key is blank or "0".
    ''' </summary>
    Sub MOSTRADADOS() 'Exibe os dados.
        If RTrim(lblAltCodigo.Text) <> "" And RTrim(lblAltCodigo.Text) <> "0" Then
            RotinasDll.execsql("banco", "StpWebMostraAlunoTurma", "StoredProcedure")
            RotinasDll.AddValue("@AltCodigo", lblAltCodigo.Text, SqlDbType.Int)

            Try ' Testa conexão com o banco de dados e preeche os controles do formulário com os respectivos dados retornados.
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.Read() Then
                    ' edtaltcodigo carries the key to GravaRegistro for a later update.
                    edtaltcodigo.Value = lblAltCodigo.Text
                    ' PopulaList puts every list back on its prompt, so it must run before any
                    ' stored value is selected below.
                    PopulaList()
                    lstCurDescricao.SelectedValue = RTrim(dr("CURcodigo") & " ")
                    ' Loads the classes of the stored course and their 0 placeholder before the
                    ' stored class is selected.
                    RotinasDll.showList("SELECT turcodigo , turdescricao FROM turma where curcodigo=" & RTrim(dr("CURcodigo") & " ") & "   ORDER BY turdescricao", "banco", lstTurCodigo, "turDescricao", "turcodigo")
                    RotinasDll.inserirList(lstTurCodigo, "Selecione uma Turma", 0)
                    lstTurCodigo.SelectedValue = RTrim(dr("TurCodigo") & " ")
                    edtRecVlrTotalRecebido.Text = RTrim(dr("MovValor") & " ")
                    ' lblalucodigo takes the record's student, so later grid loads and redirects
                    ' stay on that student.
                    lblalucodigo.Text = RTrim(dr("AluCodigo") & " ")
                    lblRecCodigo.Text = RTrim(dr("RecCodigo") & " ")
                    lblpgtefetuado.Text = RTrim(dr("MovFlagBaixa") & " ")
                    ' The same reccodigo value also went to lblRecCodigo; that label is for
                    ' display, while this hidden input is what GravaRegistro sends.
                    Edtreccodigo.Value = RTrim(dr("reccodigo") & " ")
                    edtmovcodigo.Value = RTrim(dr("movcodigo") & " ")
                    edtRecVlrTotalRecebido.Text = RTrim(dr("MovValor") & " ")
                    edtMovVlrDesconto.Value = RTrim(dr("MovVlrDesconto") & " ")
                    edtmovobservacoes.Value = RTrim(dr("movobservacoes") & " ")
                    edtMovVlrJuros.Value = RTrim(dr("MovVlrJuros") & " ")
                    edtMovVlrEncargos.Value = RTrim(dr("MovVlrEncargos") & " ")
                    ' Each SelectedValue must match an item already in its list; a value that is
                    ' missing raises an exception, which the Catch below reports as an alert.
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao"))
                    lstFunCodigo.SelectedValue = RTrim(dr("FunCodigo"))
                    lstFpgCodigo.SelectedValue = RTrim(dr("FpgCodigo"))
                    lstConta.SelectedValue = RTrim(dr("CBCCODIGO"))
                    ' A date whose text is "01/01/1900" is shown blank; the dates below follow the
                    ' same rule.
                    If RTrim(dr("MovDtVencimento") & " ") <> "01/01/1900" Then
                        edtRecDtVencimento.Text = RTrim(dr("MovDtVencimento") & " ")
                    Else
                        edtRecDtVencimento.Text = ""
                    End If
                    If RTrim(dr("MovDtCadastro") & " ") <> "01/01/1900" Then
                        lbldatacadastro.Text = RTrim(dr("MovDtCadastro") & " ")
                    Else
                        lbldatacadastro.Text = ""
                    End If
                    If RTrim(dr("MovDtPagamento") & " ") <> "01/01/1900" Then
                        lbldtpag.Text = RTrim(dr("MovDtPagamento") & " ")
                    Else
                        lbldtpag.Text = ""
                    End If
                    If RTrim(dr("MovDtCancelamento") & " ") <> "01/01/1900" Then
                        lbldtcancelamento.Text = RTrim(dr("MovDtCancelamento") & " ")
                    Else
                        lbldtcancelamento.Text = ""
                    End If

                    If RTrim(dr("movdtconciliacao") & " ") <> "01/01/1900" Then
                        lbldtconciliacao.Text = RTrim(dr("movdtconciliacao") & " ")
                    Else
                        lbldtconciliacao.Text = ""
                    End If


                Else
                    ClientScripts.ClientAlert("Matrícula do Aluno Turma Não Encontrado")
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub 'Exibe os dados.


    ''' <summary>
    ''' Covers the same controls that hABILITACAMPOS enables; a field added to one list belongs in
    ''' the other as well.
    ''' </summary>
    Sub DESABILITACAMPOS() 'Desabilita os campos para não permitir a edição.

        lblAltCodigo.Enabled = False
        lblalucodigo.Enabled = False
        lblRecCodigo.Enabled = False
        lblAluNome.Enabled = False
        lstCurDescricao.Enabled = False
        lstTurCodigo.Enabled = False
        lblperiodo.Enabled = False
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
    Sub hABILITACAMPOS() 'Habiita os campos para a edição.

        lblAltCodigo.Enabled = True
        lblalucodigo.Enabled = True
        lblRecCodigo.Enabled = True
        lblAluNome.Enabled = True
        lstCurDescricao.Enabled = True
        lstTurCodigo.Enabled = True
        lblperiodo.Enabled = True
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

    End Sub
    ''' <summary>
    ''' Selecting 0 relies on the 0 prompts added by PopulaList. The student code and name are not
    ''' cleared, so the form stays on the current student.
    ''' </summary>
    Sub LimpaTela() 'Limpa os campos de cadastro, liberando o formulário para nova inclusão.
        lblAltCodigo.Text = ""
        lblRecCodigo.Text = ""
        lstCurDescricao.SelectedValue = 0
        lstTurCodigo.SelectedValue = 0
        lblperiodo.Text = ""
        lstFunCodigo.SelectedValue = 0
        lstFpgCodigo.SelectedValue = 0
        lblpgtefetuado.Text = ""
        edtRecVlrTotalRecebido.Text = ""
        edtRecDtVencimento.Text = ""
        lstConta.SelectedValue = 0
        lbldatacadastro.Text = ""
        lbldtpag.Text = ""
        lbldtconciliacao.Text = ""
        lbldtcancelamento.Text = ""

    End Sub 'Limpa os campos de cadastro, liberando o formulário para nova inclusão.

    ''' <summary>
    ''' Turns each list that is still on its 0 prompt into "" and any real choice into "certo", so
    ''' the "nulo" checks below can report it. For example, lstConta on its prompt makes
    ''' valcampoformConta "", so "Conta" is checked as empty.
    ''' </summary>
    Sub validacampos()
        Dim valcampoformConta As String

        If lstConta.SelectedItem.Value = 0 Then
            valcampoformConta = ""
        Else
            valcampoformConta = "certo"
        End If

        Dim valcampoformCurso As String

        If lstCurDescricao.SelectedItem.Value = 0 Then
            valcampoformCurso = ""
        Else
            valcampoformCurso = "certo"
        End If

        Dim valcampoformTurma As String

        If lstTurCodigo.SelectedItem.Value = 0 Then
            valcampoformTurma = ""
        Else
            valcampoformTurma = "certo"
        End If

        Dim valcampoformFunCodigo As String

        If lstFunCodigo.SelectedItem.Value = 0 Then
            valcampoformFunCodigo = ""
        Else
            valcampoformFunCodigo = "certo"
        End If

        Dim valcampoformfpgCodigo As String

        If lstFpgCodigo.SelectedItem.Value = 0 Then
            valcampoformfpgCodigo = ""
        Else
            valcampoformfpgCodigo = "certo"
        End If

        Dim msg As String
        ' Each allvalidator call gets the value, the check "nulo", a field label and msg. Only the
        ' last call passes "finaliza", and btnSalvarClick reads Validacao.Result afterwards.
        msg = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        Validacao.allvalidator(lblalucodigo.Text, "nulo", "Aluno", "", msg)

        Validacao.allvalidator(edtRecDtVencimento.Text, "nulo", "Data de Vencimento", "", msg)
        Validacao.allvalidator(edtRecVlrTotalRecebido.Text, "nulo", "Valor", "", msg)
        Validacao.allvalidator(valcampoformfpgCodigo, "nulo", "Forma Pagamento", "", msg)
        Validacao.allvalidator(valcampoformFunCodigo, "nulo", "Funcionário", "", msg)

        Validacao.allvalidator(valcampoformTurma, "nulo", "Turma", "", msg)
        Validacao.allvalidator(valcampoformCurso, "nulo", "Curso", "", msg)
        Validacao.allvalidator(valcampoformConta, "nulo", "Conta", "", msg)

        Validacao.allvalidator(lstCurDescricao.SelectedValue, "nulo", "CURSO", "finaliza", msg)


    End Sub

    ''' <summary>
    ''' With a student set, the four secondary buttons become visible and all except Matricula are
    ''' enabled. Otherwise DesabilitaBotoes only disables them and leaves their visibility as it
    ''' was.
    ''' </summary>
    Sub HabilitaBotoes()

        If RTrim(lblalucodigo.Text) <> "" And RTrim(lblalucodigo.Text) <> "0" Then
            btnEndereco.Visible = True
            btnMatricula.Visible = True
            btnAluno.Visible = True
            btnPagamento.Visible = True
            btnAluno.Enabled = True
            btnEndereco.Enabled = True
            btnMatricula.Enabled = False
            btnPagamento.Enabled = True

        Else
            Call DesabilitaBotoes()
        End If

    End Sub

    Sub DesabilitaBotoes()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub

    'eventos da turma por curso

    Private Sub lstCurDescricao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCurDescricao.SelectedIndexChanged
        populaturma()
    End Sub

    ''' <summary>
    ''' Refills lstTurCodigo with the chosen course's classes plus the 0 prompt and selects the
    ''' prompt, so no class from the previous course stays chosen. CLng turns the course code into a
    ''' number before it enters the SQL text; course 5, for example, gives "where curcodigo=5".
    ''' </summary>
    Sub populaturma()
        If lstCurDescricao.SelectedItem.Value <> 0 And lstCurDescricao.SelectedItem.Value <> "" Then
            RotinasDll.showList("SELECT turcodigo , turdescricao FROM turma where curcodigo=" & CLng(Validacao.nulo(lstCurDescricao.SelectedItem.Value, 0)) & "   ORDER BY turdescricao", "banco", lstTurCodigo, "turDescricao", "turcodigo")
            RotinasDll.inserirList(lstTurCodigo, "Selecione uma Turma", 0)
            lstTurCodigo.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma curso para poder selecionar a turma !")
        End If

    End Sub

    Private Sub edtalucodigo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edtalucodigo.TextChanged
        ' AndAlso skips the numeric comparison when the box is empty or not numeric, so such text
        ' gets the prompt below.
        If edtalucodigo.Text <> "" AndAlso IsNumeric(edtalucodigo.Text) AndAlso edtalucodigo.Text <> 0 Then
            ' The typed code becomes the current student, the enrollments are listed and the entry
            ' controls are hidden. lblalucodigo keeps the code across postbacks, so the check in
            ' Page_Load does not bring the controls back.
            lblalucodigo.Text = edtalucodigo.Text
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
