Imports Daldalin.functions
Imports System.Data.SqlClient

Public Class CadAluno
    Inherits System.Web.UI.Page

#Region "variáveis"

    Public webforms As webforms = New webforms
    Public RotinasDll As Rotinas = New Rotinas
    ''' <summary>
    ''' The reader field is shared by GravaAluno, MostraDados and btnLocalizar_Click. Each one
    ''' reassigns it and then closes the command's connection when it finishes, so no reader stays
    ''' in use from one call to the next.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
    Public alertas As Alerta = New Alerta
    Public ClientScripts As ClientScripts = New ClientScripts
    Public menu As menu = New menu
    Public Validacao As validate = New validate
    Public util As Utilitario = New Utilitario
    Public xmlfile As xmlfile = New xmlfile
    ''' <summary>
    ''' The report path is built once per page instance as the RelPath setting followed by
    ''' "\relcliente.RPT". Imprimir loads exactly this file before adding parameters.
    ''' </summary>
    Public Documento As String = System.Configuration.ConfigurationSettings.AppSettings("RelPath") & "\relcliente.RPT"
    ''' <summary>
    ''' The server, user, database and password settings are read here and only handed to
    ''' CrystalExport.logonnew in Imprimir. Changing a setting takes effect on the next request,
    ''' because each request builds a new page.
    ''' </summary>
    Public Servidor As String = System.Configuration.ConfigurationSettings.AppSettings("RelServer")
    Public Usuario As String = System.Configuration.ConfigurationSettings.AppSettings("usuario")
    Public Banco As String = System.Configuration.ConfigurationSettings.AppSettings("RelDataBase")
    Public Senha As String = System.Configuration.ConfigurationSettings.AppSettings("senha")
    Public Empresa As String = System.Configuration.ConfigurationSettings.AppSettings("Empresa")
    Public DadosEmpresa As String = System.Configuration.ConfigurationSettings.AppSettings("DadosEmpresa")
    ''' <summary>
    ''' Fixed name passed as the last argument of CrystalExport.logonnew, together with the report
    ''' logon settings above.
    ''' </summary>
    Public Device As String = "stpWebRelCliente"
    Public CrystalExport As CrystalExport = New CrystalExport

#End Region

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button
    Public btnPagamento As System.Web.UI.WebControls.Button
    Public btnEndereco As System.Web.UI.WebControls.Button
    Public btnMatricula As System.Web.UI.WebControls.Button
    Public btnAluno As System.Web.UI.WebControls.Button
    Protected WithEvents edtflagincatu As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents lblCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents lblCPF As System.Web.UI.WebControls.Label
    Protected WithEvents lblRG As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluNome As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDataNasc As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblAluCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents lblDataCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluCPF As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluRG As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluHomePage As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluCelular As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDDDFoneRes As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneRes As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneCom As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluNomeContato As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluFoneContato As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents edtAluDDDFoneCom As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDDDFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtAluDDDFoneContato As System.Web.UI.WebControls.TextBox
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Situation filter for the search panel. btnLocalizar_Click and Imprimir read it, while
    ''' rdbFlagSituacao holds the situation of the record being edited.
    ''' </summary>
    Protected WithEvents rdbFlagsituacaopesquisa As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents edtPesqCliNome As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPesqCliNome As System.Web.UI.WebControls.Label
    Protected WithEvents edtPesqCliCpfCnpj As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPesqCliCpfCnpj As System.Web.UI.WebControls.Label
    Protected WithEvents btnLocalizar As System.Web.UI.WebControls.Button
    Protected WithEvents edtPesqCliCodigo As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPesqCliCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents btnImprimir As System.Web.UI.WebControls.Button
    Protected WithEvents lstTipoExportacao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTipoExportacao As System.Web.UI.WebControls.Label
    Protected WithEvents lblPesquisaCliente As System.Web.UI.WebControls.Label
    Protected WithEvents panelPesquisa As System.Web.UI.WebControls.Panel
    Protected WithEvents panelCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCliFlagSituacao As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents lstCurso As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstturma As System.Web.UI.WebControls.DropDownList
    Protected WithEvents edtAluDDDCel As System.Web.UI.WebControls.TextBox
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents edttcadcodigo As System.Web.UI.HtmlControls.HtmlInputHidden

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Código de Designer do Web Forms exige esta chamada de método
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, so the delete button carries the confirmation
        ' prompt whatever state the page is in.
        Me.ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        ' First load only: the cadastro panel is shown with fields locked and the secondary
        ' navigation buttons disabled. Later postbacks keep their state through the controls
        ' themselves.
        If Not IsPostBack Then
            'Limpa a tela
            panelPesquisa.Visible = False
            botoesCadastro()
            DesabilitaCampos()
            DesabilitaBotoes()

            ' A code arriving in the query string, such as aluCodigo=15, is trimmed, HTML-encoded
            ' into lblAluCodigo and then loaded. An empty code or "0" leaves the blank form in
            ' place.
            If Request.QueryString("aluCodigo") <> "" And Request.QueryString("aluCodigo") <> "0" Then
                lblAluCodigo.Text = Server.HtmlEncode(RTrim(Request.QueryString("aluCodigo")))
                MostraDados()
                HabilitaBotoes()
                BotoesMostrar()
            End If

            ' With pesquisa=0 the page opens straight into the search panel. This works because
            ' btnPesquisar still shows "Pesquisar" on a first load, so pesquisa takes its opening
            ' branch.
            If Request.QueryString("pesquisa") = "0" Then
                pesquisa()

            End If

        End If


    End Sub

#Region "Funções Índice"

    ''' <summary>
    ''' Turns one permission character into a Boolean. Only "F" or "f" gives False; any other text
    ''' gives True, including the empty string that Mid returns when the position is past the end of
    ''' the permission string. For example, ConvertFlag("f") is False and ConvertFlag("") is True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "botoes"

    ''' <summary>
    ''' Idle state with no record loaded. Include and search follow characters 1 and 7 of
    ''' menu.GetBotoesCadastro, and alter, delete, save and cancel are forced off. Example: for
    ''' "TFFFFFT", only Incluir and Pesquisar end up enabled.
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
    ''' Turns off all six main action buttons at once, with no regard to the menu permission
    ''' strings.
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
    ''' Turns off the same six action buttons that BotoesErro turns off.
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
    ''' State for a loaded record. Characters 1, 2, 3 and 7 of menu.GetBotoesMostrar drive include,
    ''' alter, delete and search, and save and cancel stay off until an edit starts.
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
    ''' Editing state. Only save, cancel and search can be on, taken from characters 4, 5 and 7 of
    ''' menu.GetBotoesSalvar, so no second include or delete can start in the middle of an edit.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 7, 1))

    End Function

    ''' <summary>
    ''' gotoAluno goes back to cadAluno.aspx itself with no code attached. This is why
    ''' HabilitaBotoes and MenuSecundario_Liberado keep btnAluno disabled.
    ''' </summary>
    Public Sub gotoAluno(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadAluno.aspx")
    End Sub

    Public Sub gotoEndereco(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each of the secondary pages below receives the current lblAluCodigo text as alucodigo.
        ' Whether they have a record to open therefore depends on a code having been loaded or
        ' saved first.
        Response.Redirect("cadEnderecoAluno.aspx?alucodigo=" & lblAluCodigo.Text)
    End Sub

    Public Sub gotoMatricula(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadalututurma.aspx?alucodigo=" & lblAluCodigo.Text)

    End Sub

    Public Sub gotoPagamentAluno(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadrecboleto.aspx?alucodigo=" & lblAluCodigo.Text)

    End Sub

    Public Sub gotoDigitalizar(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("caddigialuno.aspx?alucodigo=" & lblAluCodigo.Text)
    End Sub

    ''' <summary>
    ''' Disables the four secondary navigation buttons without touching their Visible property.
    ''' </summary>
    Public Sub MenuSecundario_Cadastro()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables endereço, matrícula and pagamento, but not aluno, without touching Visible. This
    ''' matches the enabled pattern HabilitaBotoes sets when a code is present.
    ''' </summary>
    Public Sub MenuSecundario_Liberado()

        btnAluno.Enabled = False
        btnEndereco.Enabled = True
        btnMatricula.Enabled = True
        btnPagamento.Enabled = True

    End Sub

#End Region

#Region "Botão Incluir"
    Sub btnIncluirClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The registration date is stamped here as today's date in dd/MM/yyyy. GravaAluno later
        ' sends this label text as @AluDataCadastro.
        lblDataCadastro.Text = String.Format("{0:dd/MM/yyyy}", Date.Now)
        HabilitaCampos()
        ' LimpaCampos runs after HabilitaCampos and also clears lblAluCodigo and resets the
        ' situation to "A". A new record therefore starts with no code and with a radio selection
        ' that GravaAluno can read.
        LimpaCampos()
        botoesSalvar()
        DesabilitaBotoes()
        ' The "I" flag makes GravaAluno read the new code back from the result, and makes Cancelar
        ' clear the form instead of reloading a record.
        edtflagincatu.Value = "I"
    End Sub

#End Region

#Region "Botão Alterar"
    ''' <summary>
    ''' Alter keeps the loaded values and the code in lblAluCodigo. Only the mode flag changes, and
    ''' GravaAluno sends that flag to the same procedure used for inclusion.
    ''' </summary>
    Sub btnAlterarClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        edtflagincatu.Value = "A"
        HabilitaCampos()
        botoesSalvar()
        DesabilitaBotoes()

    End Sub

#End Region

#Region "Botão Salvar"
    Sub btnSalvarClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' ValidaCampos reports through Validacao.Result, and a value of -1 stops the save. With
        ' any other result, the form is locked and shown as a loaded record only when GravaAluno
        ' returns True.
        ValidaCampos()

        If Validacao.Result <> -1 Then
            If GravaAluno() Then
                DesabilitaCampos()
                HabilitaBotoes()
                BotoesMostrar()
            End If
        End If

    End Sub

#End Region

#Region "Botão Excluir"
    Sub btnExcluirClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The form is cleared only when ExcluiAluno returns True. On a failed delete, ExcluiAluno
        ' has already reloaded the record and its buttons.
        If ExcluiAluno() Then
            DesabilitaCampos()
            DesabilitaBotoes()
            botoesCadastro()
            LimpaCampos()
        End If
    End Sub

#End Region

#Region "Botão Pesquisar"
    Sub btnPesquisarClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        pesquisa()
    End Sub

    ''' <summary>
    ''' The caption of btnPesquisar doubles as the panel state: "Pesquisar" means the cadastro panel
    ''' is showing, and "Cadastro" means the search panel is. Each call swaps the caption and the
    ''' two panels.
    ''' </summary>
    Public Sub pesquisa()
        If btnPesquisar.Text = "Pesquisar" Then
            btnPesquisar.Text = "Cadastro"
            panelPesquisa.Visible = True
            ' The course list is filled each time the search panel opens, and the turma list is
            ' reset to its single placeholder item.
            PopulaListPesquisa()
            panelCadastro.Visible = False
            btnIncluir.Enabled = False
            btnAlterar.Enabled = False
            btnExcluir.Enabled = False
            ' The secondary navigation buttons are hidden, not just disabled, while searching. The
            ' return branch makes them visible again.
            btnEndereco.Visible = False
            btnMatricula.Visible = False
            btnAluno.Visible = False
            btnPagamento.Visible = False
            DesabilitaCampos()
        Else
            btnPesquisar.Text = "Pesquisar"
            panelPesquisa.Visible = False

            panelCadastro.Visible = True
            ' A non-empty name is the test for a loaded record when coming back from the search.
            ' Without a name the page returns to the idle state, with the secondary buttons
            ' visible but keeping their earlier enabled state.
            If edtAluNome.Text <> "" Then
                BotoesMostrar()
                HabilitaBotoes()
            Else
                botoesCadastro()
                btnEndereco.Visible = True
                btnMatricula.Visible = True
                btnAluno.Visible = True
                btnPagamento.Visible = True
            End If

        End If
    End Sub

#End Region

#Region "Botão Cancelar"
    Sub btnCancelarClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DesabilitaCampos()
        ' Cancelling an include throws the form away. Cancelling an alteration reloads the stored
        ' values through MostraDados, which needs lblAluCodigo to still hold the code.
        If RTrim(edtflagincatu.Value) = "I" Then
            LimpaCampos()
            botoesCadastro()
            DesabilitaBotoes()
        Else
            MostraDados()
            BotoesMostrar()
            HabilitaBotoes()
        End If
    End Sub
#End Region

#Region "Botão Sair"
    'sem botāo sair
    Sub gotosair(ByVal obj As System.Object, ByVal e As System.EventArgs)
    End Sub

#End Region


#Region "Botão incluir Senha"
    Sub PopulaList()

    End Sub

#End Region

#Region "Validação"

    Sub ValidaCampos()

        ' The same header text is passed to each allvalidator call. Only the last call passes
        ' "finaliza", so the four checks run as one group, in this order: name, birth date, CPF,
        ' RG.
        Dim errString As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        'validação edtAluNome
        Validacao.allvalidator(edtAluNome.Text, "nulo", "Nome do Aluno", "", errString)
        Validacao.allvalidator(edtAluDataNasc.Text, "nulo", "Data de Nascimento", "", errString)
        Validacao.allvalidator(edtAluCPF.Text, "nulo", "CPF do aluno ou Responsável", "", errString)
        Validacao.allvalidator(edtAluRG.Text, "nulo", "RG do Aluno ou Responsável ", "finaliza", errString)

    End Sub

#End Region

#Region "Gravando..."
    ''' <summary>
    ''' Returns False unless the procedure returns a row. The function name is only set to True
    ''' inside the row branch, so a missing row or an exception leaves the Boolean default.
    ''' </summary>
    Function GravaAluno() As Boolean
        RotinasDll.ExecSql("BANCO", "stpWebGravaCadastro", "StoredProcedure")
        ' The parameters are added in the same order the form shows them. The code goes through
        ' Validacao.nulo with 0 as the fallback, so a new record built from the cleared
        ' lblAluCodigo sends that fallback.
        RotinasDll.AddValue("@AluCodigo", (Validacao.nulo(RTrim(lblAluCodigo.Text), 0)), SqlDbType.Int)
        RotinasDll.AddValue("@AluNome", (Validacao.nulo(edtAluNome.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluCPF", (Validacao.nulo(edtAluCPF.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluRG", (Validacao.nulo(edtAluRG.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluDataNasc", (Validacao.nulo(edtAluDataNasc.Text, "")), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@AluDataCadastro", (Validacao.nulo(lblDataCadastro.Text, "")), SqlDbType.SmallDateTime)
        RotinasDll.AddValue("@AluHomePage", (Validacao.nulo(edtAluHomePage.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluEmail", (Validacao.nulo(edtAluEmail.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDCel", (Validacao.nulo(edtAluDDDCel.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluCelular", (Validacao.nulo(edtAluCelular.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFoneRes", (Validacao.nulo(edtAluDDDFoneRes.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluFoneRes", (Validacao.nulo(edtAluFoneRes.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFoneCom", (Validacao.nulo(edtAluDDDFoneCom.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluFoneCom", (Validacao.nulo(edtAluFoneCom.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFAX ", (Validacao.nulo(edtAluDDDFax.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluFAX", (Validacao.nulo(edtAluFoneFax.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluNomeContato", (Validacao.nulo(edtAluNomeContato.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluDDDFoneContato", (Validacao.nulo(edtAluDDDFoneContato.Text, "")), SqlDbType.Char)
        RotinasDll.AddValue("@AluFoneContato", (Validacao.nulo(edtAluFoneContato.Text, "")), SqlDbType.Char)
        ' The selected item is read directly, so a situation must be selected. LimpaCampos and
        ' MostraDados both set one before a save can happen.
        RotinasDll.AddValue("@AluFlagSituacao", rdbFlagSituacao.SelectedItem.Value, SqlDbType.Char)
        ' When the hidden field is empty, "I" is passed as the Validacao.nulo fallback.
        RotinasDll.AddValue("@FlagIncAtu", (Validacao.nulo(RTrim(edtflagincatu.Value), "I")), SqlDbType.Char)
        RotinasDll.AddValue("@tcadCodigo", (Validacao.nulo(edttcadcodigo.Value, 1)), SqlDbType.Int)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            If dr.Read Then
                ' On an insert, the row's Codigo column becomes the page's current code.
                ' HabilitaBotoes then sees a code and shows the secondary navigation to the new
                ' record. On an alteration, the existing code is kept.
                If RTrim(edtflagincatu.Value) = "I" Then
                    lblAluCodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaAluno = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' The close sits after the Try block, so it runs whether the save succeeded, returned no
        ' row or raised an exception that was caught.
        RotinasDll.Comando.Connection.Close()

    End Function
#End Region

#Region "Mostra dados"

    ''' <summary>
    ''' Fills every field from the first row of stpWebMostraCadastro. Each text is built as
    ''' RTrim(value &amp; " "), so a database null and trailing padding both come out as plain
    ''' trimmed text, and a null gives an empty string.
    ''' </summary>
    Sub MostraDados()

        'mostra os dados da pessoa
        If RTrim(lblAluCodigo.Text) <> "" And RTrim(lblAluCodigo.Text) <> "0" Then

            RotinasDll.ExecSql("banco", "stpWebMostraCadastro", "StoredProcedure")
            RotinasDll.AddValue("@AluCodigo", lblAluCodigo.Text, SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                If dr.Read Then
                    edttcadcodigo.Value = RTrim(dr("tcadCodigo") & " ")
                    lblAluCodigo.Text = RTrim(dr("AluCodigo") & " ")
                    ' Both dates are shown as dd/MM/yyyy, the same format btnIncluirClick uses for
                    ' the registration date.
                    lblDataCadastro.Text = String.Format("{0:dd/MM/yyyy}", dr("AluDataCadastro"))
                    edtAluNome.Text = RTrim(dr("AluNome") & " ")
                    edtAluDataNasc.Text = String.Format("{0:dd/MM/yyyy}", dr("AluDataNasc"))
                    edtAluCPF.Text = RTrim(dr("AluCPF") & " ")
                    edtAluRG.Text = RTrim(dr("AluRG") & " ")
                    edtAluHomePage.Text = RTrim(dr("AluHomePage") & " ")
                    edtAluEmail.Text = RTrim(dr("AluEmail") & " ")
                    edtAluDDDCel.Text = RTrim(dr("AluDDDCel") & " ")
                    edtAluCelular.Text = RTrim(dr("AluCelular") & " ")
                    edtAluDDDFoneRes.Text = RTrim(dr("AluDDDFoneRes") & " ")
                    edtAluFoneRes.Text = RTrim(dr("AluFoneRes") & " ")
                    edtAluFoneCom.Text = RTrim(dr("AluFoneCom") & " ")
                    edtAluFoneFax.Text = RTrim(dr("AluFAX") & " ")
                    edtAluNomeContato.Text = RTrim(dr("AluNomeContato") & " ")
                    edtAluFoneContato.Text = RTrim(dr("AluFoneContato") & " ")
                    edtAluDDDFoneCom.Text = RTrim(dr("AluDDDFoneCom") & " ")
                    edtAluDDDFax.Text = RTrim(dr("AluDDDFAX") & " ")
                    edtAluDDDFoneContato.Text = RTrim(dr("AluDDDFoneContato") & " ")
                    ' The situation radio takes the FlagSituacao column, and the record buttons
                    ' switch to the loaded-record state straight away.
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao") & " ")
                    BotoesMostrar()
                Else
                    ' When no row comes back, the fields keep whatever they held and the buttons
                    ' go back to idle.
                    ClientScripts.ClientAlert("Cliente Não Encontrado")
                    botoesCadastro()
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try

            RotinasDll.Comando.Connection.Close()

        End If

    End Sub

#End Region

#Region "Excluindo.."

    ''' <summary>
    ''' Returns True only when the delete procedure runs without an exception. Any returned rows are
    ''' not read, so a procedure that deletes nothing still counts as success.
    ''' </summary>
    Function ExcluiAluno() As Boolean

        'deleta os dados da pessoa
        If RTrim(lblAluCodigo.Text) <> "" And lblAluCodigo.Text <> "0" Then

            RotinasDll.ExecSql("banco", "stpWebExcluiCadastro", "StoredProcedure")
            RotinasDll.AddValue("@AluCodigo", lblAluCodigo.Text, SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiAluno = True
                ' On success the form and the code label are cleared here, before btnExcluirClick
                ' clears them again.
                LimpaCampos()
                botoesCadastro()
                lblCodigo.Text = ""
                lblDataCadastro.Text = ""
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' After a failed delete the record is read again, so the screen shows what is
                ' actually stored.
                MostraDados()
                BotoesMostrar()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Cliente não selecionado!")
        End If

    End Function

#End Region

#Region "Funções Cadastro"

#Region "Limpando campos"
    ''' <summary>
    ''' Also clears lblAluCodigo. After this call HabilitaBotoes treats the page as having no
    ''' record, and the navigation redirects carry an empty alucodigo.
    ''' </summary>
    Sub LimpaCampos()

        lblAluCodigo.Text = ""
        edtAluNome.Text = ""
        edtAluDataNasc.Text = ""
        edtAluCPF.Text = ""
        edtAluRG.Text = ""
        edtAluHomePage.Text = ""
        edtAluEmail.Text = ""
        edtAluDDDCel.Text = ""
        edtAluCelular.Text = ""
        edtAluDDDFoneRes.Text = ""
        edtAluFoneRes.Text = ""
        edtAluFoneCom.Text = ""
        edtAluFoneFax.Text = ""
        edtAluNomeContato.Text = ""
        edtAluFoneContato.Text = ""
        edtAluDDDFoneCom.Text = ""
        edtAluDDDFax.Text = ""
        edtAluDDDFoneContato.Text = ""
        ' The situation is reset to "A" instead of being cleared, so rdbFlagSituacao always has a
        ' selection for GravaAluno to read.
        rdbFlagSituacao.SelectedValue = "A"
    End Sub

#End Region

#Region "Habilita Campos"
    ''' <summary>
    ''' Must cover the same controls as DesabilitaCampos and LimpaCampos. A field added to the form
    ''' needs adding to all three, and to GravaAluno and MostraDados.
    ''' </summary>
    Sub HabilitaCampos()
        edtAluNome.Enabled = True
        edtAluDataNasc.Enabled = True
        edtAluCPF.Enabled = True
        edtAluRG.Enabled = True
        edtAluHomePage.Enabled = True
        edtAluEmail.Enabled = True
        edtAluDDDCel.Enabled = True
        edtAluCelular.Enabled = True
        edtAluDDDFoneRes.Enabled = True
        edtAluFoneRes.Enabled = True
        edtAluFoneCom.Enabled = True
        edtAluFoneFax.Enabled = True
        edtAluNomeContato.Enabled = True
        edtAluFoneContato.Enabled = True
        edtAluDDDFoneCom.Enabled = True
        edtAluDDDFax.Enabled = True
        edtAluDDDFoneContato.Enabled = True
        rdbFlagSituacao.Enabled = True
    End Sub

#End Region

#Region "Desabilita Campos"
    Sub DesabilitaCampos()
        edtAluNome.Enabled = False
        edtAluDataNasc.Enabled = False
        edtAluCPF.Enabled = False
        edtAluRG.Enabled = False
        edtAluHomePage.Enabled = False
        edtAluEmail.Enabled = False
        edtAluDDDCel.Enabled = False
        edtAluCelular.Enabled = False
        edtAluDDDFoneRes.Enabled = False
        edtAluFoneRes.Enabled = False
        edtAluFoneCom.Enabled = False
        edtAluFoneFax.Enabled = False
        edtAluNomeContato.Enabled = False
        edtAluFoneContato.Enabled = False
        edtAluDDDFoneCom.Enabled = False
        edtAluDDDFax.Enabled = False
        edtAluDDDFoneContato.Enabled = False
        rdbFlagSituacao.Enabled = False
    End Sub

#End Region

#Region "Habilita Botoes"
    ''' <summary>
    ''' Shows and enables the secondary navigation only when lblAluCodigo holds a code other than
    ''' "0". With no code it falls back to DesabilitaBotoes, which changes Enabled but leaves
    ''' Visible as it was.
    ''' </summary>
    Sub HabilitaBotoes()
        If RTrim(lblAluCodigo.Text) <> "" And RTrim(lblAluCodigo.Text) <> "0" Then
            btnEndereco.Visible = True
            btnMatricula.Visible = True
            btnAluno.Visible = True
            btnPagamento.Visible = True
            btnAluno.Enabled = False
            btnEndereco.Enabled = True
            btnMatricula.Enabled = True
            btnPagamento.Enabled = True
        Else
            DesabilitaBotoes()
        End If

    End Sub

#End Region

#Region "Desabilita Botoes"
    ''' <summary>
    ''' Disables the four secondary buttons but leaves them visible. Only pesquisa hides them.
    ''' </summary>
    Sub DesabilitaBotoes()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Runs the student search with the name, CPF/CNPJ and code boxes, the selected course and
    ''' turma, and the situation filter. Empty text boxes become a single space, and an empty course
    ''' or turma becomes 0, through Validacao.nulo.
    ''' </summary>
    Private Sub btnLocalizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocalizar.Click

        'Retorna aluno pela pesquisa
        RotinasDll.ExecSql("Banco", "stpWebPesquisaAluno", "StoredProcedure")
        RotinasDll.AddValue("@aluNome", (Validacao.nulo(edtPesqCliNome.Text, " ")), SqlDbType.Char)
        RotinasDll.AddValue("@aluCpfCnpj", (Validacao.nulo(edtPesqCliCpfCnpj.Text, " ")), SqlDbType.Char)
        RotinasDll.AddValue("@aluCodigo", (Validacao.nulo(edtPesqCliCodigo.Text, " ")), SqlDbType.Char)
        RotinasDll.AddValue("@curcodigo", (Validacao.nulo(lstCurso.SelectedValue, 0)), SqlDbType.Int)
        RotinasDll.AddValue("@turcodigo", (Validacao.nulo(lstTurma.SelectedValue, 0)), SqlDbType.Int)
        RotinasDll.AddValue("@FlagSituacao", (Validacao.nulo(rdbFlagsituacaopesquisa.SelectedItem.Value, "A")), SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            ' The grid is bound straight to the open reader. DataBind has to run before the
            ' connection is closed below, or the rows could not be read.
            DgPesquisa.DataSource = dr
            DgPesquisa.DataBind()

        Catch ex As Exception
            ClientScripts.ClientAlert(ex.Message)
        End Try

        RotinasDll.Comando.Connection.Close()
    End Sub

    ''' <summary>
    ''' Handles a grid row command. The student code is taken from cell index 5 of the clicked row,
    ''' trimmed the same way MostraDados trims database values, and then loaded.
    ''' </summary>
    Sub RetornaCliente(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'mostra os dados do aluno através do cliente
        lblAluCodigo.Text = RTrim(e.Item.Cells(5).Text & " ")
        MostraDados()
        panelCadastro.Visible = True
        panelPesquisa.Visible = False
        ' Resetting the caption keeps pesquisa in step, so the next click on btnPesquisar opens
        ' the search again.
        btnPesquisar.Text = "Pesquisar"

        ' As in pesquisa, an empty name after MostraDados means no record was found, and the page
        ' returns to the idle state.
        If edtAluNome.Text <> "" Then
            BotoesMostrar()
            HabilitaBotoes()
        Else
            botoesCadastro()
            btnEndereco.Visible = True
            btnMatricula.Visible = True
            btnAluno.Visible = True
            btnPagamento.Visible = True
        End If
    End Sub

    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub

    ''' <summary>
    ''' Streams the report as a download in place of the page. The report is loaded, given the
    ''' search boxes and company settings as parameters, logged on, and then exported to a temporary
    ''' file that is written to the response.
    ''' </summary>
    Sub Imprimir()
        CrystalExport.objCrystalReportDocument.Load(Documento)
        CrystalExport.addparameter("@CliNome", (Validacao.nulo(edtPesqCliNome.Text, "")))
        CrystalExport.addparameter("@CliCpfCnpj", (Validacao.nulo(edtPesqCliCpfCnpj.Text, "")))
        CrystalExport.addparameter("@CliCodigo", (Validacao.nulo(edtPesqCliCodigo.Text, "")))
        CrystalExport.addparameter("@FlagSituacao", (Validacao.nulo(rdbFlagsituacaopesquisa.SelectedItem.Value, " ")))
        CrystalExport.addparameter("@Empresa", Empresa)
        CrystalExport.addparameter("@DadosEmpresa", DadosEmpresa)
        CrystalExport.logonnew(Servidor, Banco, Usuario, Senha, Device)
        Response.ClearContent()
        Response.ClearHeaders()
        Response.ContentType = CrystalExport.relacionar(lstTipoExportacao.SelectedItem.Value)
        ' The selected export value is appended straight after "relatorio" in the file name, and
        ' CrystalExport.relacionar turns the same value into the content type.
        Response.AddHeader("content-disposition", "attachment; filename = relatorio" & lstTipoExportacao.SelectedItem.Value)
        Response.WriteFile(CrystalExport.CreateReport("TEMP", lstTipoExportacao.SelectedItem.Value, "PDF"))
        ' Flushing and then closing the response ends the request after the file, so no page
        ' markup follows the report bytes.
        Response.Flush()
        Response.Close()
    End Sub

    Sub PopulaListPesquisa()
        RotinasDll.ShowList("SELECT curCodigo, curDescricao FROM curso  ORDER BY curDescricao", "banco", lstCurso, "curDescricao", "curCodigo")
        RotinasDll.inserirList(lstCurso, "Todos", 0)
        lstCurso.SelectedValue = 0

        RotinasDll.inserirList(lstTurma, "Selecione um Curso", 0)
        lstTurma.SelectedValue = 0
    End Sub

    Private Sub lstCurso_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCurso.SelectedIndexChanged
        If lstCurso.SelectedValue <> 0 And lstCurso.SelectedValue <> "" Then
            ' CInt turns the selected value into an integer before it is joined into the query
            ' text. For example, selecting course 12 produces "where curcodigo=12".
            RotinasDll.ShowList( _
             "SELECT turcodigo , turdescricao FROM turma where curcodigo=" & CInt(Validacao.nulo(lstCurso.SelectedValue, 0)) & " and FlagSituacao = 'A'  ORDER BY turdescricao", _
                "banco", lstTurma, "turDescricao", "turcodigo")

            RotinasDll.inserirList(lstTurma, "Todas", 0)
            lstTurma.SelectedValue = 0
        Else
            ClientScripts.ClientAlert("Selecione uma curso para poder selecionar a turma !")
        End If
    End Sub

End Class
