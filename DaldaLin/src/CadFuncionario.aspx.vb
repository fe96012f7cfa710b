Imports AjaxPro
Imports showdialog
Imports aguarde
Imports erros
Imports crystalexport
Imports menudll
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports funcoes


''' <summary>
''' Web Forms page that lets a user register, view, edit and delete an employee record held in two
''' parts: a general cadastro row, written by stpWebGravaCadastro, and a funcionario row, written by
''' stpWebGravaFuncionario. On first load it fills the employee-type list, locks the fields, and
''' shows the record named by the FunCodigo query value; every request then refills the grid from
''' StpWebMostraFuncionarioDataGrid. Picking a grid row or a query code loads a record through
''' MOSTRADADOS, Incluir and Alterar set the I/A mode flag and unlock the fields, and Salvar
''' validates and then runs the two save procedures in sequence. State between postbacks lives in
''' controls: lblalucodigo and lblFunCodigo hold the keys, edttcadcodigo holds the cadastro type
''' code and edtflagincatu holds the mode. Which toolbar buttons are enabled comes from
''' single-character flags in strings returned by the menu object.
''' </summary>
Public Class CadFuncionario
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Helper objects are created once per request, with the page instance; the page keeps nothing
    ''' between postbacks except what its controls carry.
    ''' </summary>
    Public webforms As New webforms                 'class de botões menu->browsers e suporte á webdeveloper
    ''' <summary>
    ''' Every database method first calls ExecSql on this object, then adds parameters and opens
    ''' RotinasDll.Comando.Connection. The methods share this one command, so each must close the
    ''' connection before the next one starts.
    ''' </summary>
    Public RotinasDll As New Rotinas                'class de rotinas do sistema
    ''' <summary>
    ''' Shared reader field, reassigned by each query method. It is never closed directly; closing
    ''' the command's connection is what releases it.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta                    'class de janelas box
    Public ClientScripts As New ClientScripts       'class de scripts gerados pelo sql
    Public menu As New menu                         'class de permissoes aos usuarios, liberaçao de botões
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    ''' <summary>
    ''' Toolbar and secondary-menu buttons held as plain fields. The Botoes* methods and
    ''' HabilitaBotoes/DesabilitaBotoes set their Enabled and Visible flags.
    ''' </summary>
    Public btnPesquisar, btnIncluir, btnExcluir, btnAlterar, btnSalvar, btnCancelar, btnFuncionario, btnEndereco As Button
    'controles de inclusao
#Region " Código gerado pelo Web Form Designer "

    'Esta chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Mode flag for the save procedures: "I" after Incluir, "A" after Alterar, cleared by Excluir.
    ''' Being a TextBox, it keeps its value across postbacks between the mode click and Salvar.
    ''' </summary>
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblFunCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblDataCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents edtFunTitEleitor As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstTFuCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents edtFunZona As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtFunDataAdmissao As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtFunFuncao As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtFunCartTrabalho As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtFunDataDesligamento As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtFunCNH As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtFunDadosAdicionais As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Main record key. Every load, save and delete guards on it being neither blank nor "0", and
    ''' the redirects pass it on as Funcodigo.
    ''' </summary>
    Protected WithEvents lblalucodigo As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Result grid. CarregaDbgrid only queries while it is Visible, and its row command is handled
    ''' by RetornacLIENTE.
    ''' </summary>
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents edtAluNome As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluCPF As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluRG As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDDDFoneRes As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDataNasc As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneRes As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluHomePage As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluDDDFoneCom As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneCom As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluDDDFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluNomeContato As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label23 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluFoneContato As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDDDFoneContato As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluCelular As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDDDCel As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstAluSexo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblCliFlagSituacao As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents edttcadcodigo As System.Web.UI.HtmlControls.HtmlInputHidden

    'Declaração exigida pelo Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esta chamada de método
        'Não a modifique com o editor de códigos.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The delete confirmation is attached on every request, before the postback check. The
    ''' first-load branch runs its steps in this order: fill the list, set the default buttons, lock
    ''' the fields, switch off the secondary menu, and then maybe load a record. The grid reload at
    ''' the end runs on postbacks as well, so the grid always reflects the latest save or delete.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")
        If Not Page.IsPostBack Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()                              'desabilita os campos da tela
            DesabilitaBotoes()
            ' The record is loaded only when FunCodigo is present and not "0". ASP.NET
            ' query-string keys are case-insensitive, so the mixed-case spellings here and on the
            ' next line read the same value. Because VB's And is not short-circuiting, both tests
            ' always run.
            If Request.QueryString("FunCodigo") <> "" And Request.QueryString("FunCodigo") <> "0" Then
                ' The query value becomes the main key that MOSTRADADOS queries with. It is
                ' trimmed and HTML-encoded before being stored in the label.
                lblalucodigo.Text = Server.HtmlEncode(RTrim(Request.QueryString("funCodigo")))
                MOSTRADADOS()
                HabilitaBotoes()
            End If
        End If
        ' This runs after any first-load setup and on every postback, before the button click
        ' handlers fire.
        CarregaDbgrid()
    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                      conversor de flag texto para boolean                  |
    '   +----------------------------------------------------------------------------+
    Function ConvertFlag(ByVal flag) 'return booleano
        ' Only "F", in either case, yields False; every other value gives True, including an empty
        ' string. For example, Mid("TFT", 2, 1) is "F", so that flag disables its button, while
        ' Mid("TF", 4, 1) is "" and so enables its button.
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

    '   +----------------------------------------------------------------------------+
    '   |                      padronizar/liberar/travar  botoes                     |
    '   +----------------------------------------------------------------------------+

    Function botoesCadastro()
        'botao incluir 
        'flag1 Menu
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro(), 1, 1))
        ' Idle state: only Incluir may be enabled, and only if the first character of
        ' menu.GetBotoesCadastro() isn't "F". Everything else stays off until a record is shown or
        ' an edit starts.
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Used when the grid query fails. It turns every toolbar button off so that no action runs
    ''' against a page that failed to load.
    ''' </summary>
    Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Record-shown state. Characters 1, 2 and 3 of menu.GetBotoesMostrar() control Incluir,
    ''' Alterar and Excluir. For example, "TTF" enables Incluir and Alterar but not Excluir. Salvar,
    ''' Cancelar and Pesquisar stay off.
    ''' </summary>
    Function BotoesMostrar()
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 1, 1))
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 2, 1))
        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 3, 1))
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Edit state, entered from Incluir and Alterar. Salvar and Cancelar follow characters 4 and 5
    ''' of menu.GetBotoesSalvar(), and every other button is off, so the user must save or cancel
    ''' before doing anything else.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 5, 1))
        btnPesquisar.Enabled = False

    End Function

    '   +----------------------------------------------------------------------------+
    '   |                       MOV PARA A TELA DE FUNCIONARIO                       |
    '   +----------------------------------------------------------------------------+
    Public Sub gotoFuncionario(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reopens this page with the current key as Funcodigo, so the first-load branch of
        ' Page_Load reloads the record. Response.Redirect ends the current request.
        Response.Redirect("cadFuncionario.aspx?Funcodigo=" & lblalucodigo.Text)
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                       MOV PARA A TELA DE CADASTRO DE ENDERECO
    '   +----------------------------------------------------------------------------+
    Public Sub gotoEndereco(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Moves to the address page, passing the current main key as Funcodigo. HabilitaBotoes
        ' enables the Endereco button only when that key is set.
        Response.Redirect("cadFuncionarioEndereco.aspx?Funcodigo=" & lblalucodigo.Text)
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                       BLOQUEAR E DESBLOQUEAR MENUS
    '   +----------------------------------------------------------------------------+
    Sub MenuSecundario_Cadastro()
        ' Both secondary menu buttons are locked while a record is being registered.
        btnFuncionario.Enabled = False
        btnEndereco.Enabled = False
    End Sub

    ''' <summary>
    ''' Funcionario is enabled here but Endereco is not; HabilitaBotoes is what enables Endereco.
    ''' </summary>
    Sub MenuSecundario_Liberado()
        btnFuncionario.Enabled = True
        btnEndereco.Enabled = False

    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                      grava a página visitada pelo usuario                  |
    '   +----------------------------------------------------------------------------+
    Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                       f use  btn incluir do aspx                           |
    '   +----------------------------------------------------------------------------+
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' Insert mode. The fields are unlocked and the save buttons set before LimpaTela blanks
        ' the text, and the flag is set to "I" last. LimpaTela leaves the key labels and
        ' edttcadcodigo as they were.
        lblstatus.Text = ""
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
        edtflagincatu.Text = "I"
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                       f use  btn editar do aspx                            |
    '   +----------------------------------------------------------------------------+
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' Edit mode for the record already on screen. Only the flag is set to "A"; the loaded
        ' values and keys stay in the controls for GravaRegistro to send.
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                       func use  btn excluir do aspx                        |
    '   +----------------------------------------------------------------------------+
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' The flag is cleared and the idle buttons restored before the delete runs, so the toolbar
        ' is reset whatever the result. The grid is refreshed and the form cleared only when
        ' ExcluiRegistro returns True.
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
            DESABILITACAMPOS()
        End If
    End Sub


    '   +----------------------------------------------------------------------------+
    '   |                      faz uso  btn salvar do aspx                           |
    '   +----------------------------------------------------------------------------+
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)

        ' validacampos must run first. btnSalvarClick reads Validacao.Result right after it, and
        ' nothing is saved when that value is -1.
        validacampos()
        If Validacao.Result <> -1 Then
            ' On success, the grid is reloaded so the new or changed row shows. Buttons return to
            ' idle and fields lock, then HabilitaBotoes enables Endereco, because after an insert
            ' lblalucodigo now holds the returned key.
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                DESABILITACAMPOS()
                HabilitaBotoes()
            End If
        End If
    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                       faz uso  btn pesquisar do aspx                       |
    '   +----------------------------------------------------------------------------+
    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' Redirects to cadaluno.aspx with the current key as alucodigo and pesquisa=0.
        Response.Redirect("cadaluno.aspx?alucodigo=" & lblalucodigo.Text & "&pesquisa=0")
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                       faz uso  btn cancelar do aspx                        |
    '   +----------------------------------------------------------------------------+
    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' Leaves edit mode without reloading. The fields lock but keep whatever the user typed,
        ' and edtflagincatu keeps its last value.
        lblstatus.Text = ""
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub


    '   +----------------------------------------------------------------------------+
    '   |                           grava um novo Aluno                              |
    '   +----------------------------------------------------------------------------+
    Function GravaRegistro() As Boolean
        '----------------------------------------------------------------------------------------------------------
        ' TABELA E USO : aluno e tcadastro
        ' stored procedure stpWebGravaCadastro - INSERE OU ATUALIZA UM REGISTRO NA TABELA Aluno e TCadastro
        '----------------------------------------------------------------------------------------------------------
        RotinasDll.ExecSql("BANCO", "stpWebGravaCadastro", "StoredProcedure")

        ' The first of two save steps. Each form value is passed to Validacao.nulo with a
        ' fallback, and that result becomes a stored-procedure parameter: 0 for the key, empty
        ' text for strings, and 01/01/1900 for the date fields.
        RotinasDll.AddValue("@AluCodigo", Validacao.nulo(RTrim(lblalucodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@AluNome", Validacao.nulo(edtAluNome.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluCPF", Validacao.nulo(edtAluCPF.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluRG", Validacao.nulo(edtAluRG.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluDataNasc", Validacao.nulo(edtAluDataNasc.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@AluDataCadastro", Validacao.nulo(lblDataCadastro.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@AluHomePage", Validacao.nulo(edtAluHomePage.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluEmail", Validacao.nulo(edtAluEmail.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDCel", Validacao.nulo(edtAluDDDCel.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluCelular", Validacao.nulo(edtAluCelular.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFoneRes", Validacao.nulo(edtAluDDDFoneRes.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluFoneRes", Validacao.nulo(edtAluFoneRes.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFoneCom", Validacao.nulo(edtAluDDDFoneCom.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluFoneCom", Validacao.nulo(edtAluFoneCom.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFAX ", Validacao.nulo(edtAluDDDFax.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluFAX", Validacao.nulo(edtAluFoneFax.Text, ""), SqlDbType.Char)

        RotinasDll.AddValue("@AluNomeContato", Validacao.nulo(edtAluNomeContato.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFoneContato", Validacao.nulo(edtAluDDDFoneContato.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@AluFoneContato", Validacao.nulo(edtAluFoneContato.Text, ""), SqlDbType.Char)
        ' The situation value is read directly, with no fallback. If no radio option is selected,
        ' SelectedItem is Nothing and this line throws before the Try below is reached.
        RotinasDll.AddValue("@AluFlagSituacao", rdbFlagSituacao.SelectedItem.Value, SqlDbType.Char)
        ' This flag tells stpWebGravaCadastro whether to insert or update. A blank flag is sent as
        ' "I".
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(RTrim(edtflagincatu.Text), "I"), SqlDbType.Char)

        ' This is the value MOSTRADADOS stored in the hidden field. LimpaTela does not clear it.
        RotinasDll.AddValue("@tcadCodigo", edttcadcodigo.Value, SqlDbType.Int)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            ' Success requires the procedure to return at least one row. With no row, an alert is
            ' shown and the function keeps its default False.
            If dr.Read Then
                ' Only on insert is the main key replaced by the returned Codigo column, so the
                ' second step and the later HabilitaBotoes call see the new code. For example, if
                ' the row comes back with Codigo 57, lblalucodigo becomes "57" and @AluCodigo in
                ' the next procedure is 57.
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblalucodigo.Text = dr("Codigo")
                Else
                End If
                ' The connection is closed before the second step, which prepares its own
                ' procedure call on RotinasDll and opens the connection again.
                RotinasDll.Comando.Connection.Close()
                ' The overall result comes from the employee step alone. It is True only if both
                ' procedures returned a row and neither threw.
                GravaRegistro = Grava_Funcionario_Na_Tabela_Funcionario()
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' This runs after both success and failure. Closing a SqlConnection that is already closed
        ' has no effect.
        RotinasDll.Comando.Connection.Close()

    End Function


    ''' <summary>
    ''' The second save step, reached only from GravaRegistro after the cadastro step has returned a
    ''' row. It uses the same mode flag and the key that step may have just replaced, and it shows
    ''' the success alert for the whole save.
    ''' </summary>
    Function Grava_Funcionario_Na_Tabela_Funcionario() As Boolean
        RotinasDll.ExecSql("BANCO", "stpWebGravaFuncionario", "StoredProcedure")

        RotinasDll.AddValue("@AluCodigo", Validacao.nulo(RTrim(lblalucodigo.Text), 0), SqlDbType.Int)
        ' On insert, lblFunCodigo is normally blank, so the fallback of 0 is sent.
        RotinasDll.AddValue("@FunCodigo", Validacao.nulo(lblFunCodigo.Text, 0), SqlDbType.Int)
        ' The type list always has its "Selecione uma opção" item with value 0 from PopulaList, so
        ' if the user chose no type, 0 is sent.
        RotinasDll.AddValue("@TFuCodigo", Validacao.nulo(lstTFuCodigo.SelectedItem.Value, 0), SqlDbType.Int)

        RotinasDll.AddValue("@FunDadosAdicionais", Validacao.nulo(edtFunDadosAdicionais.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FunDataAdmissao", Validacao.nulo(edtFunDataAdmissao.Text, "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@FunDataDesligamento", Validacao.nulo(edtFunDataDesligamento.Text, "01/01/1900"), SqlDbType.SmallDateTime)

        RotinasDll.AddValue("@FunFuncao", Validacao.nulo(edtFunFuncao.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FunCartTrabalho", Validacao.nulo(edtFunCartTrabalho.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FunTitEleitor", Validacao.nulo(edtFunTitEleitor.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FunZona", Validacao.nulo(edtFunZona.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FunCNH", Validacao.nulo(edtFunCNH.Text, ""), SqlDbType.Char)

        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(RTrim(edtflagincatu.Text), "I"), SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.Read Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    ' On insert, the returned Codigo becomes the employee key shown on the form,
                    ' and the alert names inclusion; otherwise the alert names alteration.
                    lblFunCodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                ' True is set only when a row came back. An exception or an empty result leaves
                ' the default False.
                Grava_Funcionario_Na_Tabela_Funcionario = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        RotinasDll.Comando.Connection.Close()

    End Function

    '   +----------------------------------------------------------------------------+
    '   |                         exclui um  Aluno                                   |
    '   +----------------------------------------------------------------------------+
    Function ExcluiRegistro() As Boolean
        ' The delete needs a main key that is neither blank nor "0"; without one, the user is only
        ' alerted. The second test is on the untrimmed text, so it compares against exactly "0".
        If RTrim(lblalucodigo.Text) <> "" And lblalucodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiFuncionario", "StoredProcedure")
            ' Only the main key is sent; the employee key in lblFunCodigo is not passed to the
            ' delete procedure.
            RotinasDll.AddValue("@AluCodigo", lblalucodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                ' The reader's result is not used. Success means only that the call did not throw.
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' After a failed delete, the record is reloaded from the database so the form
                ' shows its stored state again. The function then returns False.
                Me.MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Funcionário não selecionado!")
        End If
    End Function


    '   +----------------------------------------------------------------------------+
    '   |                           popula Tipo Funcionario                          |
    '   +----------------------------------------------------------------------------+
    Sub PopulaList()
        ' carrega as listas Funcionario
        RotinasDll.ShowList("SELECT TfuCodigo, TfuDescricao FROM TipoFuncionario ORDER BY TfuDescricao", "banco", lstTFuCodigo, "TfuDescricao", "TfuCodigo")
        ' The placeholder is added after the query fills the list, with value 0. That 0 is what
        ' the save step sends when no type is chosen.
        RotinasDll.InserirList(lstTFuCodigo, "Selecione uma opção", 0)
        ' This preselects the placeholder by its value "0". It runs only on first load; on
        ' postbacks the list keeps its items and selection.
        lstTFuCodigo.SelectedValue = 0
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                           carrega dbgrid de Aluno cadastrados              |
    '   +----------------------------------------------------------------------------+
    Sub CarregaDbgrid()
        ' A hidden grid is never queried, and its contents are left unchanged.
        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraFuncionarioDataGrid", "StoredProcedure")
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                ' The grid is bound straight to the open reader, so the connection must stay open
                ' until DataBind has read every row. That is why the close comes after the Try.
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                ' On a query or bind error, the message is alerted and every toolbar button is
                ' disabled.
                BotoesErro()
            End Try
            ' The connection is closed only if it is open, since the open itself may have been
            ' what failed.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub

    '   +----------------------------------------------------------------------------+
    '   |                         ao clicar no dbgrid                                |
    '   +----------------------------------------------------------------------------+
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' Handles a command from a grid row. Cell 0 holds the main key and cell 1 the employee
        ' key, and MOSTRADADOS needs both of them as parameters.
        lblstatus.Text = ""
        ' A space is appended and then RTrim is applied, which turns the cell text into a string
        ' and removes trailing padding. For example, "12  " becomes "12".
        lblalucodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        lblFunCodigo.Text = RTrim(e.Item.Cells(1).Text & " ")
        Me.MOSTRADADOS()
        ' After a load, the Mostrar permissions apply, the fields are locked for viewing, and the
        ' secondary menu is enabled because a key is now set.
        BotoesMostrar()
        DESABILITACAMPOS()
        HabilitaBotoes()

    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                           mostra dados do  Aluno                           |
    '   +----------------------------------------------------------------------------+
    Sub MOSTRADADOS()
        ' Nothing is loaded unless the main key, trimmed, is neither blank nor "0". The employee
        ' key may be blank, in which case 0 is sent.
        If RTrim(lblalucodigo.Text) <> "" And RTrim(lblalucodigo.Text) <> "0" Then

                '----------------------------------------------------------------------------------------------------------
                ' TABELA E USO : Aluno
                'stpWebMostraFuncionario     - Select * Funcionario Where AluCodigo = @Alunocodigo
                '----------------------------------------------------------------------------------------------------------

                RotinasDll.ExecSql("banco", "StpWebMostraFuncionario", "StoredProcedure")
                RotinasDll.AddValue("@AluCodigo", lblalucodigo.Text, SqlDbType.Int)
                RotinasDll.AddValue("@FunCodigo", Validacao.nulo(lblFunCodigo.Text, 0), SqlDbType.Int)

                Try
                    RotinasDll.Comando.Connection.Open()
                    dr = RotinasDll.Comando.ExecuteReader()
                    If dr.Read Then
                        ' The keys are rewritten from the row itself, so the labels hold the
                        ' stored values. Each text column is concatenated with a space and
                        ' right-trimmed.
                        lblalucodigo.Text = RTrim(dr("AluCodigo") & " ")
                        lblFunCodigo.Text = RTrim(dr("FunCodigo") & " ")
                        lblDataCadastro.Text = RTrim(dr("AluDataCadastro") & " ")
                        edtAluNome.Text = RTrim(dr("AluNome") & " ")
                        edtAluDataNasc.Text = RTrim(dr("AluDataNasc") & " ")
                        edtAluCPF.Text = RTrim(dr("AluCPF") & " ")
                        edtAluRG.Text = RTrim(dr("AluRG") & " ")
                        edtAluHomePage.Text = RTrim(dr("AluHomePage") & " ")
                        edtAluEmail.Text = RTrim(dr("AluEmail") & " ")
                        ' This list selection, like the situation value further on, is set without
                        ' the appended space. A value that cannot be converted or is not in the
                        ' list throws, and the catch below reports it, leaving the fields that
                        ' follow unfilled.
                        lstTFuCodigo.SelectedValue = RTrim(dr("TFuCodigo"))
                        edtAluDDDFoneRes.Text = RTrim(dr("AluDDDFoneRes") & " ")
                        edtAluFoneRes.Text = RTrim(dr("AluFoneRes") & " ")
                        edtAluDDDCel.Text = RTrim(dr("AluDDDCel") & " ")
                        edtAluCelular.Text = RTrim(dr("AluCelular") & " ")
                        edtAluDDDFoneCom.Text = RTrim(dr("AluDDDFoneCom") & " ")
                        edtAluFoneCom.Text = RTrim(dr("AluFoneCom") & " ")
                        edtAluDDDFax.Text = RTrim(dr("AluDDDFax") & " ")
                        edtAluFoneFax.Text = RTrim(dr("AluFax") & " ")
                        edtFunDataAdmissao.Text = RTrim(dr("FunDataAdmissao") & " ")
                        edtFunDataDesligamento.Text = RTrim(dr("FunDataDesligamento") & " ")
                        edtFunFuncao.Text = RTrim(dr("FunFuncao") & " ")
                        edtFunCNH.Text = RTrim(dr("FunCNH") & " ")
                        edtFunCartTrabalho.Text = RTrim(dr("FunCartTrabalho") & " ")
                        edtFunZona.Text = RTrim(dr("FunZona") & " ")
                        edtFunTitEleitor.Text = RTrim(dr("FunTitEleitor") & " ")

                        rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao"))
                        edtAluNomeContato.Text = RTrim(dr("AluNomeContato") & " ")
                        edtAluDDDFoneContato.Text = RTrim(dr("AluDDDFoneContato") & " ")
                        edtAluFoneContato.Text = RTrim(dr("AluFoneContato") & " ")
                        ' The type code is kept in the hidden field so that a later Alterar save
                        ' sends it as @tcadCodigo.
                        edttcadcodigo.Value = RTrim(dr("tcadcodigo") & " ")


                    Else
                        ' When no row matches, the controls keep their previous contents.
                        ClientScripts.ClientAlert("Endereço do Aluno Não Encontrado")
                    End If
                Catch ex As Exception
                    Me.ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
                End Try
                RotinasDll.Comando.Connection.Close()
        End If
    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                     desabilita campos Aluno da tela                        |
    '   +----------------------------------------------------------------------------+
    Sub DESABILITACAMPOS()
        ' Locks every data control, including the two key labels. hABILITACAMPOS unlocks the same
        ' set, so any new field must be added to both lists.
        lblalucodigo.Enabled = False
        lblFunCodigo.Enabled = False
        edtAluNome.Enabled = False
        edtAluDataNasc.Enabled = False
        edtAluCPF.Enabled = False
        edtAluRG.Enabled = False
        edtAluHomePage.Enabled = False
        edtAluEmail.Enabled = False
        lstTFuCodigo.Enabled = False
        edtAluDDDFoneRes.Enabled = False
        edtAluFoneRes.Enabled = False
        edtAluDDDCel.Enabled = False
        edtAluCelular.Enabled = False
        edtAluDDDFoneCom.Enabled = False
        edtAluFoneCom.Enabled = False
        edtAluDDDFax.Enabled = False
        edtAluFoneFax.Enabled = False
        edtFunDataAdmissao.Enabled = False
        edtFunDataDesligamento.Enabled = False
        edtFunFuncao.Enabled = False
        edtFunCNH.Enabled = False
        edtFunCartTrabalho.Enabled = False
        edtFunZona.Enabled = False
        edtFunTitEleitor.Enabled = False

        rdbFlagSituacao.Enabled = False
        edtAluNomeContato.Enabled = False
        edtAluDDDFoneContato.Enabled = False
        edtAluFoneContato.Enabled = False
    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                     habilita campos Aluno da tela                          |
    '   +----------------------------------------------------------------------------+
    Sub hABILITACAMPOS()
        ' Mirror of DESABILITACAMPOS, called when Incluir or Alterar starts an edit.
        lblalucodigo.Enabled = True
        lblFunCodigo.Enabled = True
        edtAluNome.Enabled = True
        edtAluDataNasc.Enabled = True
        edtAluCPF.Enabled = True
        edtAluRG.Enabled = True
        edtAluHomePage.Enabled = True
        edtAluEmail.Enabled = True
        lstTFuCodigo.Enabled = True
        edtAluDDDFoneRes.Enabled = True
        edtAluFoneRes.Enabled = True
        edtAluDDDCel.Enabled = True
        edtAluCelular.Enabled = True
        edtAluDDDFoneCom.Enabled = True
        edtAluFoneCom.Enabled = True
        edtAluDDDFax.Enabled = True
        edtAluFoneFax.Enabled = True
        edtFunDataAdmissao.Enabled = True
        edtFunDataDesligamento.Enabled = True
        edtFunFuncao.Enabled = True
        edtFunCNH.Enabled = True
        edtFunCartTrabalho.Enabled = True
        edtFunZona.Enabled = True
        edtFunTitEleitor.Enabled = True
        rdbFlagSituacao.Enabled = True
        edtAluNomeContato.Enabled = True
        edtAluDDDFoneContato.Enabled = True
        edtAluFoneContato.Enabled = True
    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                         limpa os campos da tela                            |
    '   +----------------------------------------------------------------------------+
    Sub LimpaTela()
        ' Blanks only the free-text inputs. The key labels, lblDataCadastro, edttcadcodigo, the
        ' type list and the situation radio keep their values.
        edtAluNome.Text = ""
        edtAluDataNasc.Text = ""
        edtAluCPF.Text = ""
        edtAluRG.Text = ""
        edtAluHomePage.Text = ""
        edtAluEmail.Text = ""
        edtAluDDDFoneRes.Text = ""
        edtAluFoneRes.Text = ""
        edtAluDDDCel.Text = ""
        edtAluCelular.Text = ""
        edtAluDDDFoneCom.Text = ""
        edtAluFoneCom.Text = ""
        edtAluDDDFax.Text = ""
        edtAluFoneFax.Text = ""
        edtFunDataAdmissao.Text = ""
        edtFunDataDesligamento.Text = ""
        edtFunFuncao.Text = ""
        edtFunCNH.Text = ""
        edtFunCartTrabalho.Text = ""
        edtFunZona.Text = ""
        edtFunTitEleitor.Text = ""

        edtAluNomeContato.Text = ""
        edtAluDDDFoneContato.Text = ""
        edtAluFoneContato.Text = ""
    End Sub
    '   +----------------------------------------------------------------------------+
    '   |                           Valida campos da tela                            |
    '   +----------------------------------------------------------------------------+
    Sub validacampos()
        ' VB does not process escape sequences, so the "\n" at the end is a literal backslash
        ' followed by n, stored as two characters in the message header.
        Dim texto As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        ' Only the name field is checked, with the "nulo" rule, under the label NOME and with
        ' texto as the message header.
        Validacao.allvalidator(edtAluNome.Text, "nulo", "NOME", "finaliza", texto)

    End Sub
    Sub HabilitaBotoes()
        ' Only with a loaded or saved main key is the address button made visible and enabled. The
        ' Funcionario button stays off because it points back to this page.
        If RTrim(lblalucodigo.Text) <> "" And RTrim(lblalucodigo.Text) <> "0" Then
            btnEndereco.Visible = True
            btnFuncionario.Enabled = False
            btnEndereco.Enabled = True
        Else
            DesabilitaBotoes()
        End If
    End Sub

    ''' <summary>
    ''' Turns off both secondary buttons without changing their visibility. It is used on first load
    ''' and whenever no key is set.
    ''' </summary>
    Sub DesabilitaBotoes()
        btnFuncionario.Enabled = False
        btnEndereco.Enabled = False
    End Sub

End Class
