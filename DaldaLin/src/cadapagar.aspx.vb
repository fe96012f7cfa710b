Imports System.IO.StreamReader
Imports System.Web.UI.WebControls
''' <summary>
''' Page class for payable movements. It is a single form with two panels: pnlCadastro edits one
''' movement and PanelPesquisa searches for them. The form moves between several states: empty,
''' showing a loaded record, editing, and searching. Each state is set by calling one of the
''' button-state helpers followed by either DESABILITACAMPOS or hABILITACAMPOS.
''' </summary>
Public Class CadAPagar
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The helper objects below are created again with each page instance. ASP.NET builds a new
    ''' page object on every request, so none of them keeps state between postbacks.
    ''' </summary>
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' A single reader field is shared by GravaRegistro, MOSTRADADOS and Button1_Click. Each of
    ''' them assigns it just before reading, and it stays valid only until that method closes
    ''' RotinasDll.Comando.Connection.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    ''' <summary>
    ''' These buttons are plain fields with no WithEvents. Their click handlers below
    ''' (btnIncluirClick, btnSalvarClick and others) carry no Handles clause.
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
    Public util As New Utilitario
    Public xmlfile As New xmlfile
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
    ''' Hidden field that carries the current movement code across postbacks. Both "" and "0" mean
    ''' that no record is loaded. Page_Load, ExcluiRegistro and MOSTRADADOS check for both values
    ''' before they touch the database.
    ''' </summary>
    Protected WithEvents edtMovCodigo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblpagcodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lstfuncodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents lstconta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label31 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTNOTAFISCAL As System.Web.UI.WebControls.TextBox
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
    Protected WithEvents Label33 As System.Web.UI.WebControls.Label
    Protected WithEvents btndigitalizar As System.Web.UI.WebControls.Button
    Protected WithEvents lstRecFlagBaixa As System.Web.UI.WebControls.DropDownList

#Region " Código gerado pelo Web Form Designer "

    'Esta chamada é requerida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'A declaração a seguir é requerida pelo Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esta chamada de método
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The delete confirmation is attached on every request, postbacks included. The first-request
    ''' block starts the page with the edit panel shown, all fields locked and the scan button
    ''' disabled.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Mensagem de Confirmação de Deleção.
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")
        If (Not IsPostBack) Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()
            DesabilitaBotoes()
            pnlCadastro.Visible = True
            PanelPesquisa.Visible = False
            DesabilitaBotoes()

            ' A record is opened directly only when the MOVCodigo query value is neither empty nor
            ' "0". Any other value is loaded through MOSTRADADOS, and the scan button is then
            ' enabled.
            If (Not Request.QueryString("MOVCodigo") = "" And Not Request.QueryString("MOVCodigo") = "0") Then
                edtMovCodigo.Value = RTrim(Request.QueryString("MOVCodigo"))
                Call MOSTRADADOS()
                HabilitaBotoes()
                ' A movement whose settlement flag is "S" keeps its settlement flag, bank account
                ' and amount locked. This three-line lock is reapplied after every call that
                ' reloads or re-enables the fields.
                If lstRecFlagBaixa.SelectedItem.Value = "S" Then
                    lstRecFlagBaixa.Enabled = False
                    lstconta.Enabled = False
                    edtRecVlrTotalRecebido.Enabled = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only "F" (in either case) gives False. Every other input gives True, including "", "T" and
    ''' "X". For example, "f" gives False and "" gives True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads character 1 (Incluir) and character 7 (Pesquisar) of the permission string from
    ''' menu.GetBotoesCadastro. Mid returns "" when the position is past the end of the string, and
    ''' ConvertFlag turns "" into True. A string such as "FxxxxxT" therefore disables Incluir and
    ''' enables Pesquisar.
    ''' </summary>
    Function botoesCadastro()
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function
    ''' <summary>
    ''' Used after a failed search. It turns off all six main buttons, so only a new request or
    ''' other controls can move the page on.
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
    ''' Disables all six main buttons, the same as BotoesErro.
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
    ''' State for a loaded record. Characters 1, 2, 3 and 7 of menu.GetBotoesMostrar decide Incluir,
    ''' Alterar, Excluir and Pesquisar. Salvar and Cancelar stay off because nothing is being
    ''' edited.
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
    ''' Editing state. Only characters 4 (Salvar), 5 (Cancelar) and 7 (Pesquisar) of
    ''' menu.GetBotoesSalvar are read. Across the three helpers, positions 1 to 5 and 7 each map to
    ''' one button, and position 6 is never read.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 7, 1))
    End Function
    Sub gotoAluno(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Sub gotoEndereco(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Sub gotoMatricula(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Sub gotoPagamentAluno(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Sub gotoDigitalizar(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Turns off the four secondary navigation buttons. MenuSecundario_Liberado turns the same four
    ''' back on.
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
    Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub
    Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' edtMovCodigo is not cleared here. The insert/alter choice reaches the procedure through
        ' @FlagIncAtu instead.
        edtflagincatu.Value = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
        DesabilitaBotoes()
        lbldatacadastro.Text = String.Format("{0:dd/MM/yyyy}", DateTime.Now)
    End Sub
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Value = "A"

        botoesSalvar()
        hABILITACAMPOS()
        DesabilitaBotoes()
    End Sub
    ''' <summary>
    ''' The lists are repopulated and the buttons reset before the delete is attempted, so these
    ''' happen whatever the outcome. The screen is cleared only when ExcluiRegistro returns True.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        PopulaList()
        lblstatus.Text = ""
        edtflagincatu.Value = ""
        botoesCadastro()


        If ExcluiRegistro() Then
            LimpaTela()
            DESABILITACAMPOS()
            DesabilitaBotoes()
        End If
    End Sub
    ''' <summary>
    ''' Nothing is saved unless validation passes. After a save, MOSTRADADOS reloads the row so the
    ''' screen shows what the procedure stored, not what was typed. BotoesMostrar then overrides the
    ''' earlier botoesCadastro call.
    ''' </summary>
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        validacampos()
        If Validacao.Result <> -1 Then

            If GravaRegistro() Then
                botoesCadastro()
                DESABILITACAMPOS()
                BotoesMostrar()
                Call MOSTRADADOS()
                HabilitaBotoes()

                ' Reapplies the settlement lock to the freshly loaded values.
                If lstRecFlagBaixa.SelectedItem.Value = "S" Then
                    lstRecFlagBaixa.Enabled = False
                    lstconta.Enabled = False
                    edtRecVlrTotalRecebido.Enabled = False
                End If
            End If
        End If
    End Sub
    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        pesquisa()
    End Sub
    ''' <summary>
    ''' The button caption is the only record of which panel is showing. "Pesquisar" means the edit
    ''' panel is visible, and any other caption is treated as the search panel. Changing these
    ''' captions would break the toggle.
    ''' </summary>
    Sub pesquisa()
        If btnPesquisar.Text = "Pesquisar" Then
            btnPesquisar.Text = "Cadastro"
            PanelPesquisa.Visible = True 'Controle de Paineis da pesquisa
            pnlCadastro.Visible = False
            btnIncluir.Enabled = False
            btnAlterar.Enabled = False
            btnExcluir.Enabled = False
            btndigitalizar.Visible = False
            DESABILITACAMPOS()

            ' The search lists are rebound on every switch into search mode, so earlier filter
            ' choices are reset to their placeholders.
            populalistpesquisa()

        Else
            btnPesquisar.Text = "Pesquisar"
            PanelPesquisa.Visible = False
            pnlCadastro.Visible = True
            btndigitalizar.Visible = True


            ' Any non-empty SelectedValue in lstTicDescricao counts as a loaded record and
            ' restores the show-mode buttons. Only an empty value falls back to the insert-ready
            ' buttons.
            If Not lstTicDescricao.SelectedValue = "" Then

                Call BotoesMostrar()
                Call HabilitaBotoes()

            Else
                botoesCadastro()

            End If


        End If
    End Sub
    ''' <summary>
    ''' edtMovCodigo survives the clear. The scan button's visibility therefore still depends on
    ''' whether a code remains.
    ''' </summary>
    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""

        Call LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
        If (Not edtMovCodigo.Value = "") Then
            Call HabilitaBotoes()
        Else
            Call DesabilitaBotoes()
        End If
        ' This runs last, so in both branches the scan button ends up visible and disabled.
        btndigitalizar.Enabled = False

    End Sub
    ''' <summary>
    ''' Builds one call to StpWebGravaMovimentoAPagar for both insert and update. Each form value
    ''' goes through Validacao.nulo together with a second value: 0 for codes and amounts, "N" or
    ''' "A" for flags, a fixed date string for dates and "" for text. The result is True only when
    ''' the procedure returns a row. A missing row or any exception leaves the function's default
    ''' False, so btnSalvarClick skips the reload.
    ''' </summary>
    Function GravaRegistro() As Boolean

        RotinasDll.ExecSql("BANCO", "StpWebGravaMovimentoAPagar", "StoredProcedure")
        ' Dates are passed as text typed SmallDateTime. Conversion to a date therefore happens
        ' when the command runs.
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
        RotinasDll.AddValue("@tmocodigo", 2, SqlDbType.Int) '2 MovTipo
        RotinasDll.AddValue("@Funcodigo", Validacao.nulo(RTrim(lstfuncodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@cbccodigo", Validacao.nulo(RTrim(lstconta.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@pagnumnotaf", Validacao.nulo(RTrim(EDTNOTAFISCAL.Text), ""), SqlDbType.Char)
        ' These parameters are always sent with constant values: "" for days late and 0 for
        ' @pcicodigo.
        RotinasDll.AddValue("@pagdiasatraso", "", SqlDbType.Char)
        RotinasDll.AddValue("@pagcodigo", Validacao.nulo(RTrim(lblpagcodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MovDtConciliacao", Validacao.nulo(RTrim(edtdtconciliacao.Text), "01/01/1900"), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@pcicodigo", 0, SqlDbType.Int)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(RTrim(edtflagincatu.Value), "I"), SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.Read() Then
                ' On insert, both codes are copied back from the returned row. This lets
                ' MOSTRADADOS, ExcluiRegistro and the scan redirect address the new row. On
                ' update, only "Codigo" is read.
                If RTrim(edtflagincatu.Value) = "I" Then
                    lblpagcodigo.Text = dr("Codigo")
                    edtMovCodigo.Value = dr("MovCodigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    lblpagcodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")

            End If

        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' The connection is closed after the Try, whether or not it succeeded. The reader assigned
        ' to dr cannot be used after this.
        RotinasDll.Comando.Connection.Close()
    End Function
    ''' <summary>
    ''' Runs only when edtMovCodigo holds a code other than "" or "0". The delete counts as done
    ''' whenever ExecuteReader raises no exception, because no returned row is checked. When no code
    ''' is loaded, it alerts and returns False.
    ''' </summary>
    Function ExcluiRegistro() As Boolean

        If (Not RTrim(edtMovCodigo.Value) = "") And Not edtMovCodigo.Value = "0" Then

            RotinasDll.ExecSql("banco", "stpWebExcluiContaaPagar", "StoredProcedure")
            RotinasDll.AddValue("@movCodigo", edtMovCodigo.Value, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                'Exibindo caso não tenha sido excluido
                Call MOSTRADADOS()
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

    ''' <summary>
    ''' Binds the four edit lists from their queries. Each list then gets a placeholder, and
    ''' SelectedValue = 0 selects it. validacampos treats a value of 0 as nothing chosen.
    ''' lstTicDescricao gets only a placeholder, because its items depend on the classification and
    ''' are filled later by PopulaDescricaotitulo.
    ''' </summary>
    Sub PopulaList()


        RotinasDll.ShowList("SELECT clscodigo , clsdescricao FROM classificacao ORDER BY clsdescricao", "banco", lstClsDescricao, "clsDescricao", "clscodigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstClsDescricao, "Selecione uma opção", 0)
        lstClsDescricao.SelectedValue = 0
        Call RotinasDll.InserirList(lstTicDescricao, "Selecione a Classificação", 0)
        lstTicDescricao.SelectedValue = 0


        RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgCodigo, "fpgDescricao", "fpgcodigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstFpgCodigo, "Selecione uma opção", 0)
        lstFpgCodigo.SelectedValue = 0
        'Lista de Tipo de Forma de Pagamento

        RotinasDll.ShowList("SELECT alucodigo , alunome FROM cadastro where tcadcodigo <> 1 ORDER BY alunome", "banco", lstfuncodigo, "alunome", "alucodigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstfuncodigo, "Selecione uma opção", 0)
        lstfuncodigo.SelectedValue = 0
        'Lista Quem comprou o titulo

        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstconta, "desc", "codigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstconta, "Selecione uma opção", 0)
        lstconta.SelectedValue = 0
        'lista de Tipo de Conta cadastradas.

    End Sub
    ''' <summary>
    ''' Loads one movement into the form through StpWebMostraMovimentoAPagar. Most columns go
    ''' through "&amp; " "" followed by RTrim. VB string concatenation turns DBNull into an empty
    ''' string, so a null column shows as "". Any exception, such as a stored code that is not among
    ''' a list's items, jumps to the alert. Fields after that point keep their old contents.
    ''' </summary>
    Sub MOSTRADADOS()
        If Not RTrim(edtMovCodigo.Value) = "" And Not RTrim(edtMovCodigo.Value) = "0" Then

            RotinasDll.ExecSql("banco", "StpWebMostraMovimentoAPagar", "StoredProcedure")
            RotinasDll.AddValue("@movCodigo", edtMovCodigo.Value, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.Read() Then
                    lstFpgCodigo.SelectedValue = RTrim(dr("FpgCodigo"))
                    lstRecFlagBaixa.SelectedValue = RTrim(dr("movFlagBaixa"))
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao"))
                    edtRecDtVencimento.Text = RTrim(dr("movDtVencimento") & " ")
                    edtRecDtPagamento.Text = RTrim(dr("movdtpagamento") & " ")
                    lbldatacadastro.Text = RTrim(dr("MovDtCadastro") & " ")
                    edtRecDtCancelamento.Text = RTrim(dr("movDtCancelamento") & " ")
                    edtRecVlrDesconto.Text = RTrim(dr("movVlrDesconto") & " ")
                    edtRecVlrJuros.Text = RTrim(dr("movVlrJuros") & " ")
                    edtRecVlrTotalRecebido.Text = RTrim(dr("movvalor") & " ")
                    edtRecObservacoes.Text = RTrim(dr("movpagobservacoes") & " ")
                    ' The classification must be set before PopulaDescricaotitulo runs. That call
                    ' rebuilds lstTicDescricao for this classification, and only afterwards can
                    ' TicCodigo be selected from it.
                    lstClsDescricao.SelectedValue = RTrim(dr("ClsCodigo"))
                    PopulaDescricaotitulo()
                    lstTicDescricao.SelectedValue = RTrim(dr("TicCodigo"))
                    ' The hidden code is overwritten with the value from the row, so it follows
                    ' whatever the procedure returned.
                    edtMovCodigo.Value = RTrim(dr("movcodigo") & " ")
                    lstconta.SelectedValue = RTrim(dr("cbccodigo"))
                    lstfuncodigo.SelectedValue = RTrim(dr("funcodigo"))
                    EDTNOTAFISCAL.Text = RTrim(dr("pagnumnotaf") & " ")
                    edtRecVlrEncargos.Text = RTrim(dr("MovVlrEncargos") & " ")
                    edtdtconciliacao.Text = RTrim(dr("movdtconciliacao") & " ")
                Else
                    ClientScripts.ClientAlert("Boleto do Aluno Não Encontrado")
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Locks every editable input, including the two read-only labels. edtMovCodigo and
    ''' edtflagincatu are not touched.
    ''' </summary>
    Sub DESABILITACAMPOS()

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
        EDTNOTAFISCAL.Enabled = False
        lblpagcodigo.Enabled = False
        lstfuncodigo.Enabled = False
        edtRecVlrEncargos.Enabled = False
        edtdtconciliacao.Enabled = False
    End Sub
    ''' <summary>
    ''' Enables every field, then reapplies the settlement lock. This way, editing a settled
    ''' movement still cannot change its settlement flag, account or amount.
    ''' </summary>
    Sub hABILITACAMPOS()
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
        EDTNOTAFISCAL.Enabled = True
        lblpagcodigo.Enabled = True
        lstfuncodigo.Enabled = True
        edtRecVlrEncargos.Enabled = True

        If lstRecFlagBaixa.SelectedItem.Value = "S" Then
            lstRecFlagBaixa.Enabled = False
            lstconta.Enabled = False
            edtRecVlrTotalRecebido.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Clears text fields and returns four lists to their 0 placeholder. lstTicDescricao,
    ''' lstRecFlagBaixa, rdbFlagSituacao and the hidden fields keep their values.
    ''' </summary>
    Sub LimpaTela()

        edtdtconciliacao.Text = ""
        edtRecDtVencimento.Text = ""
        edtRecDtPagamento.Text = ""
        lbldatacadastro.Text = ""
        edtRecDtCancelamento.Text = ""
        edtRecVlrDesconto.Text = ""
        edtRecVlrJuros.Text = ""
        edtRecVlrTotalRecebido.Text = ""
        edtRecObservacoes.Text = ""
        EDTNOTAFISCAL.Text = ""
        lblpagcodigo.Text = ""
        lstClsDescricao.SelectedValue = 0
        lstconta.SelectedValue = 0
        lstFpgCodigo.SelectedValue = 0
        lstfuncodigo.SelectedValue = 0
        edtRecVlrEncargos.Text = ""

    End Sub
    ''' <summary>
    ''' Each required list is turned into a marker string: "" when its value is 0 and "certo"
    ''' otherwise. This lets the same "nulo" check in Validacao.allvalidator flag an unchosen list.
    ''' For example, lstconta on value 0 gives mskbanco = "", so "Conta" is reported. The last call
    ''' passes "finaliza", and btnSalvarClick then reads Validacao.Result.
    ''' </summary>
    Sub validacampos()
        Dim mskbanco As String
        If lstconta.SelectedItem.Value = 0 Then
            mskbanco = ""
        Else
            mskbanco = "certo"
        End If
        Dim mskclassificacao As String
        If lstClsDescricao.SelectedItem.Value = 0 Then
            mskclassificacao = ""
        Else
            mskclassificacao = "certo"
        End If
        Dim mskdescricao As String
        If lstTicDescricao.SelectedItem.Value = 0 Then
            mskdescricao = ""
        Else
            mskdescricao = "certo"
        End If

        Dim mskfuncodigo As String
        If lstfuncodigo.SelectedItem.Value = 0 Then
            mskfuncodigo = ""
        Else
            mskfuncodigo = "certo"
        End If
        Dim mskfpgcodigo As String
        If lstFpgCodigo.SelectedItem.Value = 0 Then
            mskfpgcodigo = ""
        Else
            mskfpgcodigo = "certo"
        End If
        Dim msg As String
        msg = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        Validacao.allvalidator(edtRecDtVencimento.Text, "nulo", "Data de Vencimento", "", msg)
        Validacao.allvalidator(edtRecVlrTotalRecebido.Text, "nulo", "Valor", "", msg)
        Validacao.allvalidator(mskfpgcodigo, "nulo", "Forma Pagamento", "", msg)

        Validacao.allvalidator(mskfuncodigo, "nulo", "Funcionário", "", msg)
        Validacao.allvalidator(mskclassificacao, "nulo", "Classificação", "", msg)
        Validacao.allvalidator(mskdescricao, "nulo", "Descricao Titulo", "", msg)
        Validacao.allvalidator(mskbanco, "nulo", "Conta", "", msg)

        Validacao.allvalidator(edtRecDtVencimento.Text, "nulo", "Data de Vencimento", "", msg)
        Validacao.allvalidator(edtRecVlrTotalRecebido.Text, "nulo", "Valor Total a Pagar", "finaliza", msg)

    End Sub

    Sub HabilitaBotoes()
        'ativando botão digitalizar no qual chama a tela de digitalização

        btndigitalizar.Visible = True
        btndigitalizar.Enabled = True

    End Sub
    Sub DesabilitaBotoes()
        'Desativando botão digitalizar
        btndigitalizar.Visible = True
        btndigitalizar.Enabled = False
    End Sub
    Private Sub lstClsDescricao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstClsDescricao.SelectedIndexChanged
        Call PopulaDescricaotitulo()
    End Sub
    ''' <summary>
    ''' Refills the title descriptions for the chosen classification. If the classification is 0 or
    ''' "", no query runs: an alert is shown and lstTicDescricao keeps its previous items. For
    ''' example, a classification value of "3" produces the filter clscodigo=3.
    ''' </summary>
    Sub PopulaDescricaotitulo()
        If Not lstClsDescricao.SelectedValue = 0 And Not lstClsDescricao.SelectedValue = "" Then
            RotinasDll.ShowList("SELECT ticcodigo , ticdescricao FROM descricaotitulo where clscodigo=" & CInt(Validacao.nulo(lstClsDescricao.SelectedValue, 0)) & "  ORDER BY ticdescricao", "banco", lstTicDescricao, "ticDescricao", "ticcodigo") 'conecta com o banco
            Call RotinasDll.InserirList(lstTicDescricao, "Selecione uma opção", 0)
            lstTicDescricao.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma Classificação para poder selecionar a descrição da conta a pagar !")
        End If
    End Sub
    ''' <summary>
    ''' Uses the same queries as PopulaList, but with the search-side lists and a "Todas"
    ''' placeholder at value 0. lstPesDescricao starts with only its placeholder until a
    ''' classification is chosen.
    ''' </summary>
    Sub populalistpesquisa()


        RotinasDll.ShowList("SELECT clscodigo , clsdescricao FROM classificacao ORDER BY clsdescricao", "banco", lstPesClassificacao, "clsDescricao", "clscodigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstPesClassificacao, "Todas", 0)
        lstPesClassificacao.SelectedValue = 0

        Call RotinasDll.InserirList(lstPesDescricao, "Selecione a Classificação", 0)
        lstPesDescricao.SelectedValue = 0

        RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgPesquisa, "fpgDescricao", "fpgcodigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstFpgPesquisa, "Todas", 0)
        lstFpgPesquisa.SelectedValue = 0

        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstPesConta, "desc", "codigo") 'conecta com o banco
        Call RotinasDll.InserirList(lstPesConta, "Todas", 0)
        lstPesConta.SelectedValue = 0

    End Sub
    ''' <summary>
    ''' Search-panel copy of PopulaDescricaotitulo. It filters lstPesDescricao by the chosen search
    ''' classification and alerts when that choice is 0 or "".
    ''' </summary>
    Private Sub lstPesClassificacao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPesClassificacao.SelectedIndexChanged

        If Not lstPesClassificacao.SelectedValue = 0 And Not lstPesClassificacao.SelectedValue = "" Then
            RotinasDll.ShowList("SELECT ticcodigo , ticdescricao FROM descricaotitulo where clscodigo=" & CInt(Validacao.nulo(lstPesClassificacao.SelectedValue, 0)) & " ORDER BY ticdescricao", "banco", lstPesDescricao, "ticDescricao", "ticcodigo") 'conecta com o banco
            Call RotinasDll.InserirList(lstPesDescricao, "Selecione uma opção", 0)
            lstPesDescricao.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma Classificação para poder selecionar a descrição da conta a pagar !")
        End If
    End Sub
    ''' <summary>
    ''' Grid command handler. The first cell of the clicked row holds the movement code. PopulaList
    ''' must run before MOSTRADADOS so that each list has items for the stored codes to select. The
    ''' buttons are then put in show mode with the fields locked.
    ''' </summary>
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        pnlCadastro.Visible = True 'Controle de Paineis da pesquisa
        PanelPesquisa.Visible = False
        btnPesquisar.Text = "Pesquisar"
        lblstatus.Text = ""
        edtMovCodigo.Value = RTrim(e.Item.Cells(0).Text & " ")
        Call PopulaList()
        Call MOSTRADADOS()
        Call BotoesMostrar()
        Call DESABILITACAMPOS()
        Call HabilitaBotoes()
        If lstRecFlagBaixa.SelectedItem.Value = "S" Then
            lstRecFlagBaixa.Enabled = False
            lstconta.Enabled = False
            edtRecVlrTotalRecebido.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Runs the search only while the grid is visible. Empty date filters fall back to a low start
    ''' string and a high end string, so open-ended ranges still reach the procedure as full ranges.
    ''' The other filters fall back to 0.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If DgPesquisa.Visible = True Then
            Call RotinasDll.ExecSql("banco", "StpWebPesquisaContasAPagar", "StoredProcedure")
            Call RotinasDll.AddValue("@DTVENCINICIAL", Validacao.nulo(RTrim(EDTDTVENCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
            Call RotinasDll.AddValue("@DTPAGINICIAL", Validacao.nulo(RTrim(EDTDTPAGINICIAL.Text), "01/01/1900"), SqlDbType.Char)
            Call RotinasDll.AddValue("@DTCANCINICIAL", Validacao.nulo(RTrim(EDTDTCANCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
            Call RotinasDll.AddValue("@PesClassificacao", Validacao.nulo(RTrim(lstPesClassificacao.SelectedItem.Value), 0), SqlDbType.Int)
            Call RotinasDll.AddValue("@TipoCOnta", Validacao.nulo(RTrim(lstPesConta.SelectedItem.Value), 0), SqlDbType.Int)
            Call RotinasDll.AddValue("@FpgPesquisa", Validacao.nulo(RTrim(lstFpgPesquisa.SelectedItem.Value), 0), SqlDbType.Int)
            Call RotinasDll.AddValue("@DTVENCFINAL", Validacao.nulo(RTrim(EDTDTVENCFINAL.Text), "01/01/2055"), SqlDbType.Char)
            Call RotinasDll.AddValue("@DTPAGFINAL", Validacao.nulo(RTrim(EDTDTPAGFINAL.Text), "01/01/2055"), SqlDbType.Char)
            Call RotinasDll.AddValue("@DTCANCFINAL", Validacao.nulo(RTrim(EDTDTCANCFINAL.Text), "01/01/2055"), SqlDbType.Char)
            Call RotinasDll.AddValue("@PesDescricao", Validacao.nulo(RTrim(lstPesDescricao.SelectedItem.Value), 0), SqlDbType.Int)
            Call RotinasDll.AddValue("@tipovalor", Validacao.nulo(RTrim(lsttipovalor.SelectedItem.Value), 0), SqlDbType.Char)
            Call RotinasDll.AddValue("@PEsValor", Validacao.nulo(RTrim(edtPEsValor.Text), 0), SqlDbType.Money)
            Call RotinasDll.AddValue("@pespagefetuado", Validacao.nulo(RTrim(lstpespagefetuado.SelectedItem.Value), 0), SqlDbType.Char)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                ' The reader is bound straight to the grid. DataBind must finish before the
                ' connection is closed, because the reader streams rows only while the connection
                ' is open.
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                ' A failed search alerts and turns off all six main buttons.
                BotoesErro()
            End Try
            ' Closes the connection only if it is still open, so this also works when Open itself
            ' threw.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the current hidden code, with origem=2, to the scan page. Response.Redirect ends the
    ''' current response, so nothing else on this page runs after it.
    ''' </summary>
    Private Sub btndigitalizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndigitalizar.Click
        'ativando botão digitalizar e direcionando para tela
        Response.Redirect("digitalizar.aspx?origem=2&movcodigo=" & edtMovCodigo.Value)
    End Sub

End Class
