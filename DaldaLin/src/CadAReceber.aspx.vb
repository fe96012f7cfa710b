''' <summary>
''' Maintains one receivable movement record. It fills the lookup lists, loads a record by code,
''' switches into include or alter mode, validates the input and saves, deletes, or searches through
''' stored procedures run by the shared RotinasDll command. Across postbacks, the current record
''' code lives in the hidden edtMovCodigo and the mode lives in the hidden edtflagincatu, and both
''' are read again when saving. Each database step follows the same order: ExecSql first, then
''' AddValue for every parameter, then open the connection, read, and close. Which buttons are
''' enabled comes from character positions in the strings that menu returns, read through
''' ConvertFlag.
''' </summary>
Public Class CadAReceber
    Inherits System.Web.UI.Page


    Public webforms As New webforms
    ''' <summary>
    ''' Holds a single command object that is rebuilt by each ExecSql call. Parameters added with
    ''' AddValue belong to the command from the most recent ExecSql, so two database steps must not
    ''' be interleaved.
    ''' </summary>
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Shared reader that GravaRegistro, MOSTRADADOS and Button1_Click each reassign. It is valid
    ''' only until the connection of that call is closed.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta

    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

    ''' <summary>
    ''' These buttons are plain fields without WithEvents, so their Sub ...Click handlers below
    ''' carry no Handles clause. Only Button1 and btndigitalizar are bound through Handles.
    ''' </summary>
    Public btnPesquisar, btnIncluir, btnExcluir, btnAlterar, btnSalvar, btnCancelar As System.Web.UI.WebControls.Button
    Public btnPagamento, btnEndereco, btnMatricula, btnAluno As System.Web.UI.WebControls.Button

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecDtCancelamento As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtRecDtPagamento As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblAReceber As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents lstFpgCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents edtRecDtVencimento As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecVlrJuros As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecVlrEncargos As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecVlrDesconto As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecVlrTotalRecebido As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents edtRecObservacoes As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbldatacadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtvalordocumento As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents lstClsDescricao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents lstTicDescricao As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Code of the record on screen, kept across postbacks. MOSTRADADOS treats an empty value or
    ''' "0" as "no record loaded", and a successful include fills it from the MovCodigo column.
    ''' </summary>
    Protected WithEvents edtMovCodigo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lstfuncodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents lstconta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Hidden1 As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hidden2 As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtflagincatu As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents PanelPesquisa As System.Web.UI.WebControls.Panel
    Protected WithEvents Label25 As System.Web.UI.WebControls.Label
    Protected WithEvents lstPesClassificacao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents lstPesDescricao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As System.Web.UI.WebControls.Label
    Protected WithEvents lstFpgPesquisa As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents lsttipovalor As System.Web.UI.WebControls.DropDownList
    Protected WithEvents edtPEsValor As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label30 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTVENCINICIAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents EDTDTVENCFINAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label26 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTPAGINICIAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents EDTDTPAGFINAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTCANCINICIAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents EDTDTCANCFINAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstpespagefetuado As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As System.Web.UI.WebControls.Label
    Protected WithEvents lstPesConta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label32 As System.Web.UI.WebControls.Label
    Protected WithEvents edtdtconciliacao As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblreccodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As System.Web.UI.WebControls.Label
    Protected WithEvents btndigitalizar As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' When its value is "S", several places lock this list, the account list and the total
    ''' received box, even while the other fields are editable.
    ''' </summary>
    Protected WithEvents lstRecFlagBaixa As System.Web.UI.WebControls.DropDownList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Attached on every request, postbacks included, so the delete confirmation stays on the
        ' button.
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        ' Initial setup runs only on the first request. Later requests rely on view state for list
        ' contents and enabled flags.
        If Not IsPostBack Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()
            DesabilitaBotoes()
            pnlCadastro.Visible = True
            PanelPesquisa.Visible = False
            ' A query string MOVCodigo that is neither empty nor "0" loads that record at once.
            ' The buttons stay in the idle botoesCadastro state, so Alterar and Excluir stay off
            ' until a search or save calls BotoesMostrar.
            If (Not Request.QueryString("MOVCodigo") = "") And Not (Request.QueryString("MOVCodigo") = "0") Then
                edtMovCodigo.Value = RTrim(Request.QueryString("MOVCodigo"))
                MOSTRADADOS()
                HabilitaBotoes()
                ' Same lock as in hABILITACAMPOS, applied right after loading so a record with
                ' flag "S" shows those three fields disabled.
                If lstRecFlagBaixa.SelectedItem.Value = "S" Then
                    lstRecFlagBaixa.Enabled = False
                    lstconta.Enabled = False
                    edtRecVlrTotalRecebido.Enabled = False
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Only "F", in either case, yields False; every other value yields True. Mid returns "" when
    ''' the start position is past the end of the string, so a menu string shorter than the position
    ''' asked for enables the button. For example, if character 2 is "f", Alterar is disabled.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        Select Case UCase(flag)
            Case "F"
                Return False
            Case Else
                Return True
        End Select
    End Function


    '------------------- INICIO BOTOES ------------------------

    Function botoesCadastro()
        ' Idle state: only Incluir (character 1) and Pesquisar (character 7) follow the menu
        ' string, and the rest are forced off.
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function

    ''' <summary>
    ''' Turns off every main button. Button1_Click uses it after a failed search.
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
    ''' Also turns off every main button, the same result as BotoesErro.
    ''' </summary>
    Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    Function BotoesMostrar()
        ' State for a record on screen: Incluir, Alterar and Excluir come from characters 1 to 3
        ' of GetBotoesMostrar, and Pesquisar from character 7.
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 7, 1))
    End Function

    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        ' Editing state: only Salvar (character 4), Cancelar (character 5) and Pesquisar
        ' (character 7) can be on, so the user must save or cancel before including, altering or
        ' deleting again.
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 7, 1))
    End Function

    '------------------- FIM BOTOES ------------------------

    '------------------- INICIO MENU SECUNDARIO ------------------------
    Sub gotoAluno(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub gotoEndereco(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub gotoMatricula(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub gotoPagamentAluno(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub gotoDigitalizar(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Disables the four secondary navigation buttons; MenuSecundario_Liberado below enables the
    ''' same four.
    ''' </summary>
    Sub MenuSecundario_Cadastro()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub

    Sub MenuSecundario_Liberado()
        btnAluno.Enabled = True
        btnEndereco.Enabled = True
        btnMatricula.Enabled = True
        btnPagamento.Enabled = True
    End Sub
    '------------------- FIM MENU SECUNDARIO ------------------------

    Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub

    '------------------- INICIO BOTOES MODALIDADE ------------------------

    Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' The mode must be set here, because GravaRegistro reads it to pick the procedure's
        ' include path and to copy back the new MovCodigo.
        edtflagincatu.Value = "I"
        hABILITACAMPOS()
        botoesSalvar()
        ' LimpaTela runs after hABILITACAMPOS, so the lock check there sees the flag list value
        ' left over from the previous screen.
        LimpaTela()
        DesabilitaBotoes()
        ' Stamps today's date as the registration date. GravaRegistro later sends this label text
        ' as @MovDtCadastro.
        lbldatacadastro.Text = String.Format("{0:dd/MM/yyyy}", DateTime.Now)
    End Sub

    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' Alter mode keeps the values on screen and only unlocks them. edtMovCodigo still
        ' identifies the row to update.
        edtflagincatu.Value = "A"
        botoesSalvar()
        hABILITACAMPOS()
        DesabilitaBotoes()
    End Sub

    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Value = ""
        ' Buttons return to idle before the delete is attempted. On failure they stay idle, but
        ' ExcluiRegistro reloads the record.
        botoesCadastro()
        If ExcluiRegistro() Then
            ' Reloading the lists resets every selection to the placeholder 0 before the screen is
            ' cleared.
            PopulaList()
            LimpaTela()
            DESABILITACAMPOS()
            DesabilitaBotoes()
        End If

    End Sub

    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' validacampos leaves its outcome in Validacao.Result. A value of -1 stops the save, and
        ' no database call is made.
        validacampos()
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                ' BotoesMostrar right after sets all six main buttons again, so the final state is
                ' the record-on-screen state and not the idle one.
                botoesCadastro()
                DESABILITACAMPOS()
                BotoesMostrar()
                HabilitaBotoes()
            End If
        End If
    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        pesquisa()
    End Sub

    Sub pesquisa()
        ' The button caption doubles as the panel state: "Pesquisar" means the form is showing and
        ' a click opens the search panel, while "Cadastro" means the reverse.
        If btnPesquisar.Text = "Pesquisar" Then
            btnPesquisar.Text = "Cadastro"
            PanelPesquisa.Visible = True
            pnlCadastro.Visible = False
            btnIncluir.Enabled = False
            btnAlterar.Enabled = False
            btnExcluir.Enabled = False
            btndigitalizar.Visible = False
            ' Form fields are locked while searching, and the search lists are refilled with their
            ' "Todas" entries each time the panel opens.
            DESABILITACAMPOS()
            populalistpesquisa()
        Else
            btnPesquisar.Text = "Pesquisar"
            PanelPesquisa.Visible = False
            pnlCadastro.Visible = True
            btndigitalizar.Visible = True
            ' Going back to the form, the buttons depend on whether a title description is
            ' selected: the record-on-screen state if so, otherwise idle.
            If Not lstTicDescricao.SelectedValue = "" Then
                BotoesMostrar()
                HabilitaBotoes()
            Else
                botoesCadastro()
            End If

        End If
    End Sub


    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' LimpaTela leaves edtMovCodigo untouched, so the test below still sees the code of the
        ' record that was on screen.
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()

        If edtMovCodigo.Value <> "" Then
            HabilitaBotoes()
        Else
            DesabilitaBotoes()
        End If
        ' Runs after either branch, so the digitize button always ends visible and disabled after
        ' Cancelar.
        btndigitalizar.Enabled = False

    End Sub

    Function GravaRegistro() As Boolean
        '------------ grava os campos ----------------     
        RotinasDll.ExecSql("BANCO", "StpWebGravaMovimentoAReceber", "StoredProcedure")
        ' Every parameter goes through Validacao.nulo with a fallback: 0 for codes and money,
        ' "01/01/1900" for dates, "N" and "A" for the two flags. The fixed values are @tmocodigo =
        ' 1, and @rebcodigo and @pcicodigo = 0.
        RotinasDll.AddValue("@MOvCodigo", Validacao.nulo(RTrim(edtMovCodigo.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FpgCodigo", Validacao.nulo(RTrim(lstFpgCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@movFlagBaixa", Validacao.nulo(RTrim(lstRecFlagBaixa.SelectedItem.Value), "N"), SqlDbType.Char)
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbFlagSituacao.SelectedItem.Value, "A"), SqlDbType.Char)
        RotinasDll.AddValue("@MovDtVencimento", Validacao.nulo(edtRecDtVencimento.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@movDtPagamento", Validacao.nulo(RTrim(edtRecDtPagamento.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@MovDtCadastro", Validacao.nulo(RTrim(lbldatacadastro.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@movDtCancelamento", Validacao.nulo(edtRecDtCancelamento.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@MovVlrDesconto", Validacao.nulo(edtRecVlrDesconto.Text, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovVlrJuros", Validacao.nulo(edtRecVlrJuros.Text, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovVlrEncargos", Validacao.nulo(edtRecVlrEncargos.Text, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovValor", Validacao.nulo(edtRecVlrTotalRecebido.Text, 0), SqlDbType.Money)
        RotinasDll.AddValue("@MovObservacoes", Validacao.nulo(edtRecObservacoes.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@TicCodigo", Validacao.nulo(RTrim(lstTicDescricao.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@tmocodigo", 1, SqlDbType.Int)
        RotinasDll.AddValue("@Funcodigo", Validacao.nulo(RTrim(lstfuncodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@cbccodigo", Validacao.nulo(RTrim(lstconta.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@rebcodigo", 0, SqlDbType.Int)
        RotinasDll.AddValue("@reccodigo", Validacao.nulo(RTrim(lblreccodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@pcicodigo", 0, SqlDbType.Int)
        RotinasDll.AddValue("@MovDtConciliacao", Validacao.nulo(RTrim(edtdtconciliacao.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(RTrim(edtflagincatu.Value), "I"), SqlDbType.Char)

        Try
            ' The function returns True only when the procedure returns at least one row. With no
            ' row, or on an exception, the function value keeps its default False and the caller
            ' leaves the buttons in editing mode.
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.Read() Then
                ' Only the include path copies MovCodigo back into edtMovCodigo, so later saves in
                ' alter mode and deletes use the new record. Both paths refresh lblreccodigo from
                ' "Codigo".
                If RTrim(edtflagincatu.Value) = "I" Then
                    lblreccodigo.Text = dr("Codigo")
                    edtMovCodigo.Value = dr("MovCodigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    lblreccodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If

        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' Close sits outside the Try, so it also runs after a failed Open or ExecuteReader.
        RotinasDll.Comando.Connection.Close()
    End Function

    Function ExcluiRegistro() As Boolean
        ' The guard checks the selected title description rather than edtMovCodigo, but the delete
        ' itself is by edtMovCodigo.
        If ((Not RTrim(lstTicDescricao.SelectedValue) = "") And (Not lstTicDescricao.SelectedValue = "0")) Then

            RotinasDll.ExecSql("banco", "stpWebExcluiContaaPagar", "StoredProcedure")
            RotinasDll.AddValue("@movCodigo", edtMovCodigo.Value, SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                ' No rows are read back: reaching the next line without an exception counts as
                ' success and returns True.
                RotinasDll.Comando.ExecuteReader()

                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True

            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' On failure the stored record is reloaded and the "S" lock is applied again,
                ' because btnExcluirClick has already reset the buttons.
                MOSTRADADOS()
                If lstRecFlagBaixa.SelectedItem.Value = "S" Then
                    lstRecFlagBaixa.Enabled = False
                    lstconta.Enabled = False
                    edtRecVlrTotalRecebido.Enabled = False
                End If

            End Try

            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Boleto não selecionado!")

        End If
    End Function

    '------------------- FIM BOTOES MODALIDADE ------------------------
    Sub PopulaList()
        '--------------- lista as classificacoes -----------------------------------
        RotinasDll.ShowList("SELECT clscodigo , clsdescricao FROM classificacao ORDER BY clsdescricao", "banco", lstClsDescricao, "clsDescricao", "clscodigo")
        ' Each lookup list gets a placeholder item with value 0, and it is selected. validacampos
        ' treats 0 as "nothing chosen".
        RotinasDll.InserirList(lstClsDescricao, "Selecione uma opção", 0)
        lstClsDescricao.SelectedValue = 0

        ' The title description list is not queried here; it only gets a placeholder until
        ' PopulaDescricaotitulo fills it for a chosen classification.
        RotinasDll.InserirList(lstTicDescricao, "Selecione a Classificação", 0)
        lstTicDescricao.SelectedValue = 0


        '--------------- lista as forma de pagamento ----------------------------
        RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgCodigo, "fpgDescricao", "fpgcodigo")
        RotinasDll.InserirList(lstFpgCodigo, "Selecione uma opção", 0)
        lstFpgCodigo.SelectedValue = 0

        '--------------- lista os alunos --------------------------------------
        RotinasDll.ShowList("SELECT alucodigo , alunome FROM cadastro where tcadcodigo <> 1 ORDER BY alunome", "banco", lstfuncodigo, "alunome", "alucodigo") '---carrega lista de alunos
        ' The person list shown as Funcionário is loaded from the cadastro table, excluding rows
        ' with tcadcodigo 1.
        RotinasDll.InserirList(lstfuncodigo, "Selecione uma opção", 0)
        lstfuncodigo.SelectedValue = 0

        '---------- lista as contas correntes ---------------------------
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstconta, "desc", "codigo")
        ' Each account entry's text joins the bank, agency and account descriptions, with the
        ' account code as its value.
        RotinasDll.InserirList(lstconta, "Selecione uma opção", 0)
        lstconta.SelectedValue = 0

    End Sub
    Sub MOSTRADADOS()
        ' Does nothing when no record code is set, so callers can call it safely after clearing.
        If (Not RTrim(edtMovCodigo.Value) = "") And (Not RTrim(edtMovCodigo.Value) = "0") Then

            RotinasDll.ExecSql("banco", "StpWebMostraMovimentoAReceber", "StoredProcedure")
            RotinasDll.AddValue("@movCodigo", edtMovCodigo.Value, SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader

                If dr.Read Then
                    ' Setting SelectedValue to a value missing from a list raises
                    ' ArgumentOutOfRangeException, which the Catch below turns into an alert. This
                    ' is why PopulaList must have run first.
                    lstFpgCodigo.SelectedValue = RTrim(dr("FpgCodigo"))
                    lstRecFlagBaixa.SelectedValue = RTrim(dr("movFlagBaixa"))
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao"))
                    ' Appending a space before RTrim turns a database null into an empty string,
                    ' because VB's & treats DBNull as "". The result is an empty box instead of an
                    ' error.
                    edtRecDtVencimento.Text = RTrim(dr("movDtVencimento") & " ")
                    edtRecDtPagamento.Text = RTrim(dr("movdtpagamento") & " ")
                    lbldatacadastro.Text = RTrim(dr("MovDtCadastro") & " ")
                    edtRecDtCancelamento.Text = RTrim(dr("movDtCancelamento") & " ")
                    edtRecVlrDesconto.Text = RTrim(dr("movVlrDesconto") & " ")
                    edtRecVlrJuros.Text = RTrim(dr("movVlrJuros") & " ")
                    edtRecVlrTotalRecebido.Text = RTrim(dr("movvalor") & " ")
                    edtRecObservacoes.Text = RTrim(dr("movpagobservacoes") & " ")
                    ' The order matters: the classification is selected first, then
                    ' PopulaDescricaotitulo loads the titles of that classification, and only then
                    ' can TicCodigo be selected.
                    lstClsDescricao.SelectedValue = RTrim(dr("ClsCodigo"))
                    PopulaDescricaotitulo() 'lstTicDescricao
                    lstTicDescricao.SelectedValue = RTrim(dr("TicCodigo"))
                    edtMovCodigo.Value = RTrim(dr("movcodigo") & " ")
                    lstconta.SelectedValue = RTrim(dr("cbccodigo"))
                    lstfuncodigo.SelectedValue = RTrim(dr("funcodigo"))
                    edtRecVlrEncargos.Text = RTrim(dr("MovVlrEncargos") & " ")
                    edtdtconciliacao.Text = RTrim(dr("movdtconciliacao") & " ")
                Else
                    ClientScripts.ClientAlert(" Não Encontrado")
                End If

            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub


    Sub DESABILITACAMPOS()


        ' Locks every editable field on the form. The hidden fields and the buttons are left as
        ' they are.
        lstTicDescricao.Enabled = False
        lstClsDescricao.Enabled = False
        lstFpgCodigo.Enabled = False
        lstRecFlagBaixa.Enabled = False
        rdbFlagSituacao.Enabled = False
        edtRecDtVencimento.Enabled = False
        edtRecDtPagamento.Enabled = False
        lbldatacadastro.Enabled = False
        edtRecDtCancelamento.Enabled = False
        edtRecVlrDesconto.Enabled = False
        edtRecVlrJuros.Enabled = False
        edtRecVlrTotalRecebido.Enabled = False
        edtRecObservacoes.Enabled = False
        lstconta.Enabled = False
        lblreccodigo.Enabled = False
        lstfuncodigo.Enabled = False
        edtRecVlrEncargos.Enabled = False
        edtdtconciliacao.Enabled = False


    End Sub

    Sub hABILITACAMPOS()


        ' Unlocks the same fields that DESABILITACAMPOS locks.
        edtdtconciliacao.Enabled = True
        lstTicDescricao.Enabled = True
        lstClsDescricao.Enabled = True
        lstFpgCodigo.Enabled = True
        lstRecFlagBaixa.Enabled = True
        rdbFlagSituacao.Enabled = True
        edtRecDtVencimento.Enabled = True
        edtRecDtPagamento.Enabled = True
        lbldatacadastro.Enabled = True
        edtRecDtCancelamento.Enabled = True
        edtRecVlrDesconto.Enabled = True
        edtRecVlrJuros.Enabled = True
        edtRecVlrTotalRecebido.Enabled = True
        edtRecObservacoes.Enabled = True
        lstconta.Enabled = True
        lblreccodigo.Enabled = True
        lstfuncodigo.Enabled = True
        edtRecVlrEncargos.Enabled = True
        ' The unlock is partly undone for records whose flag is "S", so the flag, the account and
        ' the total received cannot be edited there.
        If lstRecFlagBaixa.SelectedItem.Value = "S" Then
            lstRecFlagBaixa.Enabled = False
            lstconta.Enabled = False
            edtRecVlrTotalRecebido.Enabled = False
        End If
    End Sub

    Sub LimpaTela()

        ' Clears the text fields and resets four lists to 0. The title description list, the flag
        ' list, the situation radio list and edtMovCodigo keep their values.
        edtdtconciliacao.Text = ""
        edtRecDtVencimento.Text = ""
        edtRecDtPagamento.Text = ""
        lbldatacadastro.Text = ""
        edtRecDtCancelamento.Text = ""
        edtRecVlrDesconto.Text = ""
        edtRecVlrJuros.Text = ""
        edtRecVlrTotalRecebido.Text = ""
        edtRecObservacoes.Text = ""
        lblreccodigo.Text = ""
        lstClsDescricao.SelectedValue = 0
        lstconta.SelectedValue = 0
        lstFpgCodigo.SelectedValue = 0
        lstfuncodigo.SelectedValue = 0
        edtRecVlrEncargos.Text = ""

    End Sub

    Sub validacampos()
        Dim mskbanco, mskclassificacao, mskdescricao, mskfuncodigo, mskfpgcodigo As String
        mskbanco = ""
        mskclassificacao = ""
        mskdescricao = ""
        mskfuncodigo = ""
        mskfpgcodigo = ""

        ' Each list selection becomes a marker string, "" for value 0 and "certo" otherwise, so
        ' the "nulo" text check below can also flag lists left on the placeholder.
        If lstconta.SelectedItem.Value = 0 Then
            mskbanco = ""
        Else
            mskbanco = "certo"
        End If

        If lstClsDescricao.SelectedItem.Value = 0 Then
            mskclassificacao = ""
        Else
            mskclassificacao = "certo"
        End If

        If lstTicDescricao.SelectedItem.Value = 0 Then
            mskdescricao = ""
        Else
            mskdescricao = "certo"
        End If

        If lstfuncodigo.SelectedItem.Value = 0 Then
            mskfuncodigo = ""
        Else
            mskfuncodigo = "certo"
        End If

        If lstFpgCodigo.SelectedItem.Value = 0 Then
            mskfpgcodigo = ""
        Else
            mskfpgcodigo = "certo"
        End If


        ' Header of the message that the allvalidator calls add to, one call for each field
        ' checked.
        Dim campos As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        ' The calls run in order, and only the last one passes "finaliza". Checks for fields that
        ' are already filled have no effect on the message.
        Validacao.allvalidator(edtRecDtVencimento.Text, "nulo", "Data de Vencimento", "", campos)
        Validacao.allvalidator(edtRecVlrTotalRecebido.Text, "nulo", "Valor", "", campos)
        Validacao.allvalidator(mskfpgcodigo, "nulo", "Forma Pagamento", "", campos)
        Validacao.allvalidator(mskfuncodigo, "nulo", "Funcionário", "", campos)
        Validacao.allvalidator(mskclassificacao, "nulo", "Classificação", "", campos)
        Validacao.allvalidator(mskdescricao, "nulo", "Descricao Titulo", "", campos)
        Validacao.allvalidator(mskbanco, "nulo", "Conta", "", campos)
        Validacao.allvalidator(edtRecDtVencimento.Text, "nulo", "Data de Vencimento", "", campos)
        Validacao.allvalidator(edtRecVlrTotalRecebido.Text, "nulo", "Valor Total a Pagar", "finaliza", campos)

    End Sub

    Sub HabilitaBotoes()
        ' Both this and DesabilitaBotoes make the digitize button visible; they differ only in
        ' whether it is enabled.
        btndigitalizar.Visible = True
        btndigitalizar.Enabled = True
    End Sub

    Sub DesabilitaBotoes()
        btndigitalizar.Visible = True
        btndigitalizar.Enabled = False
    End Sub

    Private Sub lstClsDescricao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstClsDescricao.SelectedIndexChanged
        ' Changing the classification rebuilds the title list and resets its selection to the
        ' placeholder.
        PopulaDescricaotitulo()
    End Sub

    Sub PopulaDescricaotitulo()
        ' A classification of 0 (the placeholder) does not load titles and shows an alert instead.
        If Not (lstClsDescricao.SelectedValue = 0) And Not (lstClsDescricao.SelectedValue = "") Then

            ' CLng converts the selected classification to a number before it is joined into the
            ' SQL text, so only a numeric value reaches the query; a non-numeric value throws.
            RotinasDll.ShowList("SELECT ticcodigo , ticdescricao FROM descricaotitulo where clscodigo=" & _
                                CLng(Validacao.nulo(lstClsDescricao.SelectedValue, 0)) & _
                                "  ORDER BY ticdescricao", "banco", lstTicDescricao, "ticDescricao", "ticcodigo")
            ' The placeholder is inserted after the query rows are loaded and then selected, so
            ' MOSTRADADOS has to select TicCodigo after this call.
            RotinasDll.InserirList(lstTicDescricao, "Selecione uma opção", 0)
            lstTicDescricao.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma Classificação para poder selecionar a descrição da conta a pagar !")
        End If
    End Sub

    Sub populalistpesquisa()

        '--------------- lista as classificacoes -----------------------------------
        RotinasDll.ShowList("SELECT clscodigo , clsdescricao FROM classificacao ORDER BY clsdescricao", "banco", lstPesClassificacao, "clsDescricao", "clscodigo")
        ' Search lists use "Todas" with value 0 as their first entry. Button1_Click sends that 0
        ' when no filter is chosen.
        RotinasDll.InserirList(lstPesClassificacao, "Todas", 0)
        lstPesClassificacao.SelectedValue = 0

        ' Like the form's title list, the search title list gets only a placeholder until a search
        ' classification is picked.
        RotinasDll.InserirList(lstPesDescricao, "Selecione a Classificação", 0)
        lstPesDescricao.SelectedValue = 0

        '--------------- lista as forma de pagamento ----------------------------
        RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgPesquisa, "fpgDescricao", "fpgcodigo")
        RotinasDll.InserirList(lstFpgPesquisa, "Todas", 0)
        lstFpgPesquisa.SelectedValue = 0


        '---------- lista as contas correntes ---------------------------
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstPesConta, "desc", "codigo")
        RotinasDll.InserirList(lstPesConta, "Todas", 0)
        lstPesConta.SelectedValue = 0
    End Sub

    Private Sub lstPesClassificacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPesClassificacao.SelectedIndexChanged

        ' Same rule as PopulaDescricaotitulo, applied to the search classification and title
        ' lists.
        If Not (lstPesClassificacao.SelectedValue = 0) And Not (lstPesClassificacao.SelectedValue = "") Then

            RotinasDll.ShowList("SELECT ticcodigo , ticdescricao FROM descricaotitulo where clscodigo=" & _
                                CLng(Validacao.nulo(lstPesClassificacao.SelectedValue, 0)) & _
                                " ORDER BY ticdescricao", "banco", lstPesDescricao, "ticDescricao", "ticcodigo")
            RotinasDll.InserirList(lstPesDescricao, "Selecione uma opção", 0)
            lstPesDescricao.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma Classificação para poder selecionar a descrição da conta a pagar !")
        End If
    End Sub

    ''' <summary>
    ''' Grid command handler: the first cell of the clicked row holds the record code. The panels
    ''' and the caption are restored just as pesquisa does when returning to the form.
    ''' </summary>
    Public Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        pnlCadastro.Visible = True
        PanelPesquisa.Visible = False
        btnPesquisar.Text = "Pesquisar"
        lblstatus.Text = ""
        edtMovCodigo.Value = RTrim(e.Item.Cells(0).Text + " ")

        ' PopulaList runs before MOSTRADADOS so that every list holds the values the record will
        ' select.
        PopulaList()
        MOSTRADADOS()
        BotoesMostrar()
        ' Fields are locked after loading, and the buttons come from BotoesMostrar so the user can
        ' alter, delete or include.
        DESABILITACAMPOS()
        HabilitaBotoes()
        If lstRecFlagBaixa.SelectedItem.Value = "S" Then
            lstRecFlagBaixa.Enabled = False
            lstconta.Enabled = False
            edtRecVlrTotalRecebido.Enabled = False
        End If

    End Sub

    '----------------------------------------------------------------------------------------
    'pesquisar 
    '----------------------------------------------------------------------------------------
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The search runs only while the grid is visible.
        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebPesquisaContasAReceber", "StoredProcedure")

            ' Empty date bounds fall back to "01/01/1900" for the start and "01/01/2055" for the
            ' end. The dates are sent as Char, so the procedure parses them. For example, an empty
            ' due-date range sends 01/01/1900 to 01/01/2055.
            RotinasDll.AddValue("@DTVENCINICIAL", Validacao.nulo(RTrim(EDTDTVENCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
            RotinasDll.AddValue("@DTPAGINICIAL", Validacao.nulo(RTrim(EDTDTPAGINICIAL.Text), "01/01/1900"), SqlDbType.Char)
            RotinasDll.AddValue("@DTCANCINICIAL", Validacao.nulo(RTrim(EDTDTCANCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
            RotinasDll.AddValue("@PesClassificacao", Validacao.nulo(RTrim(lstPesClassificacao.SelectedItem.Value), 0), SqlDbType.Int)
            RotinasDll.AddValue("@TipoCOnta", Validacao.nulo(RTrim(lstPesConta.SelectedItem.Value), 0), SqlDbType.Int)
            RotinasDll.AddValue("@FpgPesquisa", Validacao.nulo(RTrim(lstFpgPesquisa.SelectedItem.Value), 0), SqlDbType.Int)
            RotinasDll.AddValue("@DTVENCFINAL", Validacao.nulo(RTrim(EDTDTVENCFINAL.Text), "01/01/2055"), SqlDbType.Char)
            RotinasDll.AddValue("@DTPAGFINAL", Validacao.nulo(RTrim(EDTDTPAGFINAL.Text), "01/01/2055"), SqlDbType.Char)
            RotinasDll.AddValue("@DTCANCFINAL", Validacao.nulo(RTrim(EDTDTCANCFINAL.Text), "01/01/2055"), SqlDbType.Char)
            RotinasDll.AddValue("@PesDescricao", Validacao.nulo(RTrim(lstPesDescricao.SelectedItem.Value), 0), SqlDbType.Int)
            RotinasDll.AddValue("@tipovalor", Validacao.nulo(RTrim(lsttipovalor.SelectedItem.Value), 0), SqlDbType.Char)
            RotinasDll.AddValue("@PEsValor", Validacao.nulo(RTrim(edtPEsValor.Text), 0), SqlDbType.Money)
            RotinasDll.AddValue("@pespagefetuado", Validacao.nulo(RTrim(lstpespagefetuado.SelectedItem.Value), 0), SqlDbType.Char)

            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader

                ' The grid binds straight to the open reader, so DataBind must read all rows
                ' before the connection is closed below.
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()

            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                ' After a failed search every main button is disabled; the user leaves this state
                ' through the "Cadastro" caption or a grid selection.
                BotoesErro()
            End Try
            ' Closes only an open connection, so it also runs cleanly when Open itself failed.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If

        End If


    End Sub


    Private Sub btndigitalizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btndigitalizar.Click
        ' Passes origem=1 and the current record code to the digitize page. Response.Redirect ends
        ' the current response here.
        Response.Redirect("digitalizar.aspx?origem=1&movcodigo=" + edtMovCodigo.Value)
    End Sub
End Class
