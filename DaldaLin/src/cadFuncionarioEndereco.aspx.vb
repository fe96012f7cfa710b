Imports webconexao
Imports webforms
Imports RotinasDll
Imports aluguel
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Security.Cryptography
Imports system.Text
''' <summary>
''' Page code behind a screen that lists, shows, adds, edits and deletes address records for the
''' code held in LBLALUCODIGO, calling stored procedures through RotinasDll and switching buttons
''' and fields between browse, edit and locked states.
''' </summary>
Public Class CadFuncionarioEndereco
    Inherits System.Web.UI.Page
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' One reader shared by GravaRegistro, CarregaDbgrid and MOSTRADADOS; each call overwrites it
    ''' with the reader from its own stored procedure.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    ''' <summary>
    ''' These buttons are enabled or disabled only through the button routines below (the Botoes*,
    ''' botoes*, MenuSecundario_*, HabilitaBotoes and DesabilitaBotoes routines).
    ''' </summary>
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button
    Public btnFuncionario As Button
    Public btnEndereco As Button
    ''' <summary>
    ''' btnSalvarClick reads Validacao.Result after validacampos has run; a value of -1 stops the
    ''' save.
    ''' </summary>
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents LBLALUCODIGO As System.Web.UI.WebControls.Label
    Protected WithEvents lblalunome As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Code of the address currently selected; empty or "0" means none, which ExcluiRegistro and
    ''' MOSTRADADOS check before calling the database. After an insert it is filled with the key the
    ''' procedure returns.
    ''' </summary>
    Protected WithEvents lblendcodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents lstTenCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndRua As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndComplemento As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndBairro As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndCEP As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndCidade As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndUF As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndPais As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndObs As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox

#Region " Código gerado pelo Designer Web Form "

    'O Designer Web Forms requer a seguinte chamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Private designerPlaceholderDeclaration As System.Object


#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Designer Web Form requer esse método de chamada
        'Não o modifique utilizando o editor de códigos.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, so the delete confirmation is attached to btnExcluir on postbacks
        ' as well.
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        ' Only the first request fills the list, sets the buttons and locks the fields; later
        ' postbacks keep these states in the controls.
        If Not IsPostBack Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()
            DesabilitaBotoes()
            ' A missing key yields Nothing, which VB compares as equal to "", so the same test
            ' skips an absent, empty or zero code.
            If (Request.QueryString("FunCodigo") <> "") And (Request.QueryString("FunCodigo") <> "0") Then
                ' The code is HTML-encoded before it is shown in the label and reused in later
                ' queries and redirects.
                LBLALUCODIGO.Text = Server.HtmlEncode(RTrim(Request.QueryString("FunCodigo")))
                MOSTRADADOS()
                HabilitaBotoes()
            End If

        End If
        ' Runs before any click handler; handlers that change data call CarregaDbgrid again, so
        ' the grid shows the result of the change.
        CarregaDbgrid()
    End Sub
    ''' <summary>
    ''' Only "F", in either case, gives False. Any other character gives True, and so does an empty
    ''' one, which Mid returns when the permission string is shorter than the position asked for.
    ''' Example: Mid("TFTFFFT", 2, 1) = "F" gives False.
    ''' </summary>
    Public Function ConvertFlag(ByVal flag)
        Select Case UCase(flag)
            Case "F"
                Return False
            Case Else
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Browse state: Incluir follows position 1 and Pesquisar position 7 of the menu's cadastro
    ''' string. With "TFFFFFT" both are enabled. Alterar, Excluir, Salvar and Cancelar stay off.
    ''' </summary>
    Public Function botoesCadastro()
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function
    ''' <summary>
    ''' Turns off all six buttons; CarregaDbgrid calls it when the grid fails to load.
    ''' </summary>
    Public Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False

    End Function
    ''' <summary>
    ''' Turns off the same six buttons as BotoesErro.
    ''' </summary>
    Public Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False

    End Function
    ''' <summary>
    ''' State for a record shown from the grid: positions 1, 2, 3 and 7 of the menu string drive
    ''' Incluir, Alterar, Excluir and Pesquisar. Salvar and Cancelar stay off until an edit starts.
    ''' </summary>
    Public Function BotoesMostrar()
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 7, 1))
    End Function
    ''' <summary>
    ''' Edit state: only Salvar (position 4), Cancelar (position 5) and Pesquisar (position 7) can
    ''' be on. This stops a second insert or a delete while an edit is open.
    ''' </summary>
    Public Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 7, 1))
    End Function
    ''' <summary>
    ''' Carries the current owner code to the main record page through the query string.
    ''' </summary>
    Public Sub gotoFuncionario(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadFuncionario.aspx?Funcodigo=" & LBLALUCODIGO.Text)
    End Sub
    ''' <summary>
    ''' Reloads this page with the same code, which runs the first-request setup again.
    ''' </summary>
    Public Sub gotoEndereco(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadFuncionarioEndereco.aspx?Funcodigo=" & LBLALUCODIGO.Text)
    End Sub
    Public Sub MenuSecundario_Cadastro()
        btnFuncionario.Enabled = False
        btnEndereco.Enabled = False
    End Sub
    Public Sub MenuSecundario_Liberado()
        btnFuncionario.Enabled = True
        btnEndereco.Enabled = False
    End Sub
    Public Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Sets the mode to "I" before unlocking the fields. LimpaTela empties the text boxes but
    ''' leaves the code labels, the list and the radio buttons as they were.
    ''' </summary>
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
    End Sub
    ''' <summary>
    ''' Keeps the values already loaded by MOSTRADADOS and only marks the mode "A" and unlocks the
    ''' fields.
    ''' </summary>
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub
    ''' <summary>
    ''' Buttons are reset before the delete runs. The grid is reloaded and the form cleared only
    ''' when ExcluiRegistro reports success.
    ''' </summary>
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
            DESABILITACAMPOS()
        End If
    End Sub
    ''' <summary>
    ''' validacampos must run first so that Validacao.Result is current. A failed save leaves the
    ''' form in edit state so the user can retry.
    ''' </summary>
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        validacampos()
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
            End If
        End If
    End Sub
    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)

    End Sub
    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub
    ''' <summary>
    ''' ExecSql is called first to prepare RotinasDll.Comando, then the parameters are added to it.
    ''' Each value is trimmed and passed to Validacao.nulo with 0 as the fallback for integer codes
    ''' and "" for text. The function returns True only when the procedure returns a row; otherwise
    ''' it keeps the Boolean default of False.
    ''' </summary>
    Public Function GravaRegistro() As Boolean
        RotinasDll.ExecSql("banco", "stpWebGravaEnderecoAluno", "StoredProcedure")
        RotinasDll.AddValue("@EndCodigo", Validacao.nulo(RTrim(lblendcodigo.Text), 0), SqlDbType.Int)
        ' The list always contains the placeholder item with value 0, which PopulaList inserts, so
        ' SelectedItem has a value to read.
        RotinasDll.AddValue("@TenCodigo", Validacao.nulo(RTrim(lstTenCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@AluCodigo", Validacao.nulo(RTrim(LBLALUCODIGO.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@EndCep", Validacao.nulo(RTrim(edtEndCEP.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndPAis", Validacao.nulo(RTrim(edtEndPais.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndUf", Validacao.nulo(RTrim(edtEndUF.Text), ""), SqlDbType.Char)
        RotinasDll.AddValue("@EndCidade", Validacao.nulo(RTrim(edtEndCidade.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndBairro", Validacao.nulo(RTrim(edtEndBairro.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndRua", Validacao.nulo(RTrim(edtEndRua.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndComplemento", Validacao.nulo(RTrim(edtEndComplemento.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndReferencia", Validacao.nulo(RTrim(edtEndReferencia.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndObs", Validacao.nulo(RTrim(edtEndObs.Text), ""), SqlDbType.VarChar)
        ' "A" is given as the fallback for the situation flag, and "I" for the mode flag on the
        ' next line.
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbFlagSituacao.SelectedItem.Value, "A"), SqlDbType.Char)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, "I"), SqlDbType.Char)

        Try
            ' Opening inside the Try sends connection failures to the same alert as execution
            ' errors.
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            ' On insert, the first row's "Codigo" column carries the new key. It is stored in
            ' lblendcodigo so the record stays selected.
            If dr.Read() Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblendcodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch e As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & e.Message)

        End Try

        ' Runs after both the success path and the Catch path.
        RotinasDll.Comando.Connection.Close()

    End Function
    ''' <summary>
    ''' Does nothing but alert when no address is selected. It returns True only if the procedure
    ''' ran without raising an exception.
    ''' </summary>
    Public Function ExcluiRegistro() As Boolean

        If RTrim(lblendcodigo.Text) <> "" And lblendcodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiEnderecoAluno", "StoredProcedure")
            RotinasDll.AddValue("@EndCodigo", lblendcodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch e As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & e.Message)
                ' On failure the stored record is reloaded, so the fields match the database
                ' again.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Endereço Aluno não selecionado!")
        End If
    End Function
    ''' <summary>
    ''' Loads the address types sorted by description, then inserts "Selecione uma opção" with value
    ''' 0 and selects it; validacampos checks this list before saving.
    ''' </summary>
    Public Sub PopulaList()

        RotinasDll.ShowList("SELECT tencodigo, tenDescricao FROM TipoEndereco ORDER BY TenDescricao", "banco", lstTenCodigo, "tenDescricao", "tenCodigo")
        RotinasDll.InserirList(lstTenCodigo, "Selecione uma opção", 0)
        lstTenCodigo.SelectedValue = 0

    End Sub
    ''' <summary>
    ''' Queries only while the grid is visible and binds the open reader directly to the grid.
    ''' </summary>
    Public Sub CarregaDbgrid()

        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraEnderecoAlunoDataGrid", "StoredProcedure")
            RotinasDll.AddValue("@aluCodigo", LBLALUCODIGO.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch e As Exception
                ClientScripts.ClientAlert(e.Message)
                BotoesErro()
            End Try

            ' The Catch path can be reached before the connection opens, so the close is done only
            ' when the state is Open.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Grid command handler: cell 0 of the clicked row holds the address code. For example, "15 "
    ''' becomes "15". The record is loaded, buttons are set for a shown record, and the fields are
    ''' locked.
    ''' </summary>
    Public Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        lblendcodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub
    ''' <summary>
    ''' Concatenating each column with " " and trimming turns a DBNull into "" and strips the
    ''' padding of fixed-width columns, so every control gets a plain string.
    ''' </summary>
    Public Sub MOSTRADADOS()

        If (RTrim(lblendcodigo.Text) <> "") And (RTrim(lblendcodigo.Text) <> "0") Then

            RotinasDll.ExecSql("banco", "StpWebMostraEnderecoAluno", "StoredProcedure")
            RotinasDll.AddValue("@endCodigo", lblendcodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.Read() Then
                    lblendcodigo.Text = RTrim(dr("EndCodigo") & " ")
                    LBLALUCODIGO.Text = RTrim(dr("AluCodigo") & " ")
                    edtEndCEP.Text = RTrim(dr("EndCep") & " ")
                    edtEndPais.Text = RTrim(dr("EndPAis") & " ")
                    edtEndUF.Text = RTrim(dr("EndUf") & " ")
                    edtEndCidade.Text = RTrim(dr("EndCidade") & " ")
                    edtEndBairro.Text = RTrim(dr("EndBairro") & " ")
                    edtEndRua.Text = RTrim(dr("EndRua") & " ")
                    edtEndComplemento.Text = RTrim(dr("EndComplemento") & " ")
                    edtEndReferencia.Text = RTrim(dr("EndReferencia") & " ")
                    edtEndObs.Text = RTrim(dr("EndObs") & " ")
                    ' The value must match a list item. A stored 0 selects the placeholder.
                    lstTenCodigo.SelectedValue = RTrim(dr("TenCodigo") & " ")
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao") & " ")
                Else
                    ClientScripts.ClientAlert("Endereço do Funcionário Não Encontrado")
                End If
            Catch e As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & e.Message)
            End Try

            RotinasDll.Comando.Connection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Locks the code labels as well as the editable fields; hABILITACAMPOS unlocks exactly the
    ''' same set.
    ''' </summary>
    Public Sub DESABILITACAMPOS()
        lblendcodigo.Enabled = False
        lstTenCodigo.Enabled = False
        LBLALUCODIGO.Enabled = False
        edtEndCEP.Enabled = False
        edtEndPais.Enabled = False
        edtEndUF.Enabled = False
        edtEndCidade.Enabled = False
        edtEndBairro.Enabled = False
        edtEndRua.Enabled = False
        edtEndComplemento.Enabled = False
        edtEndReferencia.Enabled = False
        edtEndObs.Enabled = False
        rdbFlagSituacao.Enabled = False
    End Sub
    Public Sub hABILITACAMPOS()
        lblendcodigo.Enabled = True
        lstTenCodigo.Enabled = True
        LBLALUCODIGO.Enabled = True
        edtEndCEP.Enabled = True
        edtEndPais.Enabled = True
        edtEndUF.Enabled = True
        edtEndCidade.Enabled = True
        edtEndBairro.Enabled = True
        edtEndRua.Enabled = True
        edtEndComplemento.Enabled = True
        edtEndReferencia.Enabled = True
        edtEndObs.Enabled = True
        rdbFlagSituacao.Enabled = True

    End Sub
    ''' <summary>
    ''' Clears only the text boxes; the code labels, the address type and the situation keep their
    ''' values.
    ''' </summary>
    Public Sub LimpaTela()
        edtEndCEP.Text = ""
        edtEndPais.Text = ""
        edtEndUF.Text = ""
        edtEndCidade.Text = ""
        edtEndBairro.Text = ""
        edtEndRua.Text = ""
        edtEndComplemento.Text = ""
        edtEndReferencia.Text = ""
        edtEndObs.Text = ""
    End Sub
    ''' <summary>
    ''' Builds one message header and passes it to each check. The last check receives "finaliza",
    ''' after which btnSalvarClick reads Validacao.Result.
    ''' </summary>
    Public Sub validacampos()
        Dim ls_validate As String
        ls_validate = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        Validacao.allvalidator(lstTenCodigo.SelectedItem.Value, "nulo", "Tipo Endereço", "", ls_validate)
        Validacao.allvalidator(edtEndCEP.Text, "nulo", "CEP", "finaliza", ls_validate)

    End Sub
    ''' <summary>
    ''' With a valid owner code, the main record button is enabled and the address button is shown
    ''' but disabled, since this is already the address page. Without one, both go off.
    ''' </summary>
    Public Sub HabilitaBotoes()
        If (RTrim(LBLALUCODIGO.Text) <> "") And (RTrim(LBLALUCODIGO.Text) <> "0") Then
            btnEndereco.Visible = True
            btnFuncionario.Enabled = True
            btnEndereco.Enabled = False
        Else
            DesabilitaBotoes()
        End If
    End Sub
    Public Sub DesabilitaBotoes()


        btnFuncionario.Enabled = False
        btnEndereco.Enabled = False

    End Sub
End Class
