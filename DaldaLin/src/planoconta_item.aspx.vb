Option Strict Off

Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports library

Partial Public Class PlanoContaItens
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' One instance of each helper is created per page request, and the event handlers below share
    ''' them; GravaRegistro, ExcluiRegistro, MOSTRADADOS and CarregaDbgrid each call
    ''' RotinasDll.ExecSql first and then add parameters to and open RotinasDll.Comando, so one
    ''' method has to finish with the command before another calls ExecSql.
    ''' </summary>
    Public webforms As New WebForms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Holds the most recent reader opened by GravaRegistro, MOSTRADADOS or CarregaDbgrid; each of
    ''' them overwrites it.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New Validate
    Public util As New utilitario
    Public xmlfile As New xmlfile


    ' toolbar
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button

#Region " Código gerado pelo Web Form Designer "

    'Esta chamada é requerida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: a declaração a seguir é requerida pelo Web Form Designer.
    'Não a exclua nem a mova.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: a localização do procedimento a seguir é requerida pelo Web Form Designer
    'Não o modifique usando o editor de códigos.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o Web Form Designer requer esta chamada do método
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The delete confirmation is registered on every request, postbacks included. Only the first
    ''' request fills the lists, puts the toolbar in browse state and locks the fields; then, if a
    ''' parent plan code arrived in the query string, it stores that code and loads the grid of its
    ''' items.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'botoes e status do banco
        Me.ClientScripts.ConfirmarExclusao(Me.btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        'Toolbar
        If Not IsPostBack Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()
            DesabilitaBotoes()
            ' A missing key gives Nothing, and Visual Basic compares Nothing as equal to "", so a
            ' missing key, an empty value and "0" all skip loading. With ?plcCodigo=12,
            ' lblplccodigo becomes "12" and the grid is loaded for plan 12.
            If (Not Request.QueryString("plcCodigo") = "") And (Not Request.QueryString("plcCodigo") = "0") Then
                Me.lblplccodigo.Text = Server.HtmlEncode(RTrim(Request.QueryString("plcCodigo")))
                CarregaDbgrid()
                HabilitaBotoes()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The comparison ignores case: "F" and "f" give False, and any other value, an empty string
    ''' included, gives True.
    ''' </summary>
    Public Function ConvertFlag(ByVal flag) As Object

        If (UCase(flag) = "F") Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Browse state: only Incluir and Pesquisar are on. Each of the Botoes* helpers sets Enabled on
    ''' all six toolbar buttons, so whichever one runs last decides the toolbar.
    ''' </summary>
    Public Function botoesCadastro()
        Me.btnIncluir.Enabled = True
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = True
    End Function
    ''' <summary>
    ''' Turns all six buttons off. CarregaDbgrid uses it when loading the grid fails.
    ''' </summary>
    Public Function BotoesErro()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Sets the same all-off state as BotoesErro.
    ''' </summary>
    Public Function BotoesAlterar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' A record is shown: Incluir, Alterar, Excluir and Pesquisar are on, and Salvar and Cancelar
    ''' are off.
    ''' </summary>
    Public Function BotoesMostrar()
        Me.btnIncluir.Enabled = True
        Me.btnAlterar.Enabled = True
        Me.btnExcluir.Enabled = True
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = True
    End Function

    ''' <summary>
    ''' Editing state: only Salvar, Cancelar and Pesquisar are on.
    ''' </summary>
    Public Function botoesSalvar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = True
        Me.btnCancelar.Enabled = True
        Me.btnPesquisar.Enabled = True
    End Function

    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
        'incluir maximo + 1 no codigo
        Me.lblstatus.Text = ""
        Me.edtflagincatu.Value = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
        Me.DgPesquisa.Enabled = False
    End Sub

    ''' <summary>
    ''' Unlike Incluir, this leaves the loaded values and lblpcicodigo in place, so the save updates
    ''' that record. Any flag other than "I" reaches the "Alterado" branch of GravaRegistro.
    ''' </summary>
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        'faz a mesma coisa que o salvar
        'altera dados da tabela
        Me.lblstatus.Text = ""
        Me.edtflagincatu.Value = "A"
        botoesSalvar()
        hABILITACAMPOS()
        Me.DgPesquisa.Enabled = False
    End Sub

    ''' <summary>
    ''' The lists are refilled before the delete. If the delete fails, the catch in ExcluiRegistro
    ''' calls MOSTRADADOS, which selects the record's values again in these fresh lists. The toolbar
    ''' goes to browse state whether or not the delete succeeds.
    ''' </summary>
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        'botoes
        PopulaList()
        Me.lblstatus.Text = ""
        Me.edtflagincatu.Value = ""
        botoesCadastro()
        'limpa
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
            DESABILITACAMPOS()
            Me.DgPesquisa.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' validacampos leaves its outcome in Validacao.Result, and a value of -1 stops the save. After
    ''' a successful save, BotoesMostrar runs after botoesCadastro, so the BotoesMostrar set is the
    ''' toolbar state that stays.
    ''' </summary>
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
        'grava os dados na tabela
        validacampos()
        If Not Validacao.Result = -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
                BotoesMostrar()
            End If
        End If
    End Sub

    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Returns to the parent plan page with pesquisa=1 and the current plan code.
        Response.Redirect("planoconta.aspx?pesquisa=1&plccodigo=" & Me.lblplccodigo.Text)
    End Sub

    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Only the screen and the toolbar are reset; nothing is sent to the database.
        Me.lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
        Me.DgPesquisa.Enabled = True
    End Sub
    ''' <summary>
    ''' The function returns the Visual Basic default False unless the procedure gives back a row.
    ''' In both the insert and the update branch, that row's Codigo column is written back into
    ''' lblpcicodigo, so the form keeps the code of the record the procedure reports.
    ''' </summary>
    Public Function GravaRegistro() As Boolean

        'os parâmetros devem ser colocados na ordem em que eles aparecem na stored procedure
        'os dados são acrescentados à stored procedure na ordem em que são passados
        'pciCodigo, FpgCodigo, FlagSituacao, PciValor,TicCodigo,funCodigo,plcCodigo,FlagIncAtu

        RotinasDll.ExecSql("BANCO", "StpWebGravaPlanoContaItem", "StoredProcedure")
        ' Each value goes through Validacao.nulo with a fallback (0 for codes and the value, "A"
        ' for the situation, "I" for the flag). Text values are right-trimmed first, so "7 " is
        ' sent as 7.
        Me.RotinasDll.AddValue("@pciCodigo", Me.Validacao.nulo(RTrim(Me.lblpcicodigo.Text), 0), SqlDbType.Int)
        Me.RotinasDll.AddValue("@FpgCodigo", Me.Validacao.nulo(RTrim(Me.lstFpgCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        Me.RotinasDll.AddValue("@FlagSituacao", Me.Validacao.nulo(Me.rdbsituacao.SelectedItem.Value, "A"), SqlDbType.Char)
        Me.RotinasDll.AddValue("@PciValor", Me.Validacao.nulo(Me.edtVlrTotal.Text, 0), SqlDbType.Money)
        Me.RotinasDll.AddValue("@TicCodigo", Me.Validacao.nulo(RTrim(Me.lstTicDescricao.SelectedItem.Value), 0), SqlDbType.Int)
        Me.RotinasDll.AddValue("@Funcodigo", Me.Validacao.nulo(RTrim(Me.lstfuncodigo.SelectedItem.Value), 0), SqlDbType.Int)
        Me.RotinasDll.AddValue("@plccodigo", Me.Validacao.nulo(RTrim(Me.lblplccodigo.Text), 0), SqlDbType.Int)


        Me.RotinasDll.AddValue("@FlagIncAtu", Me.Validacao.nulo(RTrim(Me.edtflagincatu.Value), "I"), SqlDbType.Char)

        Try
            Me.RotinasDll.Comando.Connection.Open()
            Me.dr = Me.RotinasDll.Comando.ExecuteReader
            'verifica se inseriu ou nao
            If Me.dr.Read Then
                If RTrim(Me.edtflagincatu.Value) = "I" Then
                    Me.lblpcicodigo.Text = Me.dr.Item("Codigo")
                    Me.ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    Me.lblpcicodigo.Text = Me.dr.Item("Codigo")
                    Me.ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                Me.ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            Me.ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " + ex.Message)
        End Try
        ' This runs after the Try block, whether the save succeeded or an exception was caught and
        ' alerted.
        Me.RotinasDll.Comando.Connection.Close()

    End Function
    ''' <summary>
    ''' Returns True only when ExecuteReader raises no exception; the success alert depends on that
    ''' alone, not on any returned rows. A blank or "0" code gives only an alert and the default
    ''' False.
    ''' </summary>
    Public Function ExcluiRegistro() As Boolean

        'para exclusão é necessário apenas passar o código para a stored procedure
        'tomar cuidado quanto à chave estrangeira pois se houver dados digitados na tabela
        'para esse registro, por exemplo, parcelas ou pagamentos, o mesmo não poderá ser excluído
        '##IMPORTANTE##
        'Quando excluir o último registro é necessário zerar as alterações na identidade da tabela
        'Pois assim é necessário que na próxima inclusão o código seja o próximo

        If (Not RTrim(Me.lblpcicodigo.Text) = "") And (Not Me.lblpcicodigo.Text = "0") Then

            RotinasDll.ExecSql("banco", "stpWebExcluiPlanoContaItem", "StoredProcedure")
            RotinasDll.AddValue("@pciCodigo", Me.lblpcicodigo.Text, SqlDbType.Int)

            Try
                Me.RotinasDll.Comando.Connection.Open()
                Me.RotinasDll.Comando.ExecuteReader()
                Me.ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True

            Catch ex As Exception
                Me.ClientScripts.ClientAlert("ERRO Exclusão : " + ex.Message)
                ' Reloads the record into the lists that btnExcluirClick refilled just before the
                ' delete, so the form shows it again after the failure.
                MOSTRADADOS()
            End Try
            Me.RotinasDll.Comando.Connection.Close()

        Else

            Me.ClientScripts.ClientAlert("Plano Conta Não Selecionado!")

        End If

    End Function
    ''' <summary>
    ''' Each list gets a placeholder and is then set to value 0, which validacampos reads as
    ''' "nothing chosen". The title list is emptied and gets only a placeholder, because its entries
    ''' depend on the chosen classification (see PopulaDescricaotitulo). The person list takes rows
    ''' of cadastro whose tcadcodigo is not 1.
    ''' </summary>
    Public Sub PopulaList()
        'combo
        Me.RotinasDll.ShowList("SELECT clscodigo , clsdescricao FROM classificacao ORDER BY clsdescricao", _
            "banco", Me.lstClsDescricao, "clsDescricao", "clscodigo")
        Me.RotinasDll.InserirList(Me.lstClsDescricao, "Selecione uma opção", 0)
        Me.lstClsDescricao.SelectedValue = 0

        Me.lstTicDescricao.Items.Clear()
        Me.RotinasDll.InserirList(Me.lstTicDescricao, "Selecione a Classificação", 0)
        Me.lstTicDescricao.SelectedValue = 0

        Me.RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", _
            "banco", Me.lstFpgCodigo, "fpgDescricao", "fpgcodigo")
        Me.RotinasDll.InserirList(Me.lstFpgCodigo, "Selecione uma opção", 0)
        Me.lstFpgCodigo.SelectedValue = 0

        Me.RotinasDll.ShowList("SELECT alucodigo , alunome FROM cadastro where tcadcodigo <> 1 ORDER BY alunome", _
            "banco", Me.lstfuncodigo, "alunome", "alucodigo")
        Me.RotinasDll.InserirList(Me.lstfuncodigo, "Selecione uma opção", 0)
        Me.lstfuncodigo.SelectedValue = 0

    End Sub
    ''' <summary>
    ''' The order of steps matters: the classification is selected and PopulaDescricaotitulo refills
    ''' the title list for it before TicCodigo is selected. Without that step the title code would
    ''' not be among the list's items, and setting a SelectedValue that is not in a list raises an
    ''' exception, which the catch turns into an alert.
    ''' </summary>
    Public Sub MOSTRADADOS()
        If (Not RTrim(Me.lblpcicodigo.Text) = "") And (Not RTrim(Me.lblpcicodigo.Text) = "0") Then

            RotinasDll.ExecSql("banco", "StpWebMostraPlanoContaItem", "StoredProcedure")
            RotinasDll.AddValue("@pciCodigo", Me.lblpcicodigo.Text, SqlDbType.Int)
            Try
                Me.RotinasDll.Comando.Connection.Open()
                Me.dr = Me.RotinasDll.Comando.ExecuteReader
                If Me.dr.Read Then
                    Me.lstFpgCodigo.SelectedValue = RTrim(Me.dr.Item("FpgCodigo"))
                    Me.rdbsituacao.SelectedValue = RTrim(Me.dr.Item("FlagSituacao"))
                    Me.lstClsDescricao.SelectedValue = RTrim(Me.dr.Item("ClsCodigo"))
                    PopulaDescricaotitulo()
                    Me.lstTicDescricao.SelectedValue = RTrim(Me.dr.Item("TicCodigo"))
                    Me.lstfuncodigo.SelectedValue = RTrim(Me.dr.Item("funcodigo"))
                    Me.edtVlrTotal.Text = RTrim(Me.dr.Item("PCIvalor"))
                Else
                    Me.ClientScripts.ClientAlert("Plano Conta Não Encontrado")
                End If
            Catch ex As Exception
                Me.ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " + ex.Message)
            End Try

            Me.RotinasDll.Comando.Connection.Close()
        End If

    End Sub
    ''' <summary>
    ''' Locks the six input controls; hABILITACAMPOS below unlocks the same six.
    ''' </summary>
    Public Sub DESABILITACAMPOS()
        Me.lstTicDescricao.Enabled = False
        Me.lstClsDescricao.Enabled = False
        Me.lstFpgCodigo.Enabled = False
        Me.rdbsituacao.Enabled = False
        Me.edtVlrTotal.Enabled = False
        Me.lstfuncodigo.Enabled = False
    End Sub
    Public Sub hABILITACAMPOS()
        Me.lstTicDescricao.Enabled = True
        Me.lstClsDescricao.Enabled = True
        Me.lstFpgCodigo.Enabled = True
        Me.rdbsituacao.Enabled = True
        Me.edtVlrTotal.Enabled = True
        Me.lstfuncodigo.Enabled = True
    End Sub
    ''' <summary>
    ''' Sets the four lists back to their value-0 placeholders and empties the amount. rdbsituacao
    ''' and lblpcicodigo keep their values.
    ''' </summary>
    Public Sub LimpaTela()
        'limpa a tela superior
        Me.lstTicDescricao.SelectedValue = 0
        Me.lstClsDescricao.SelectedValue = 0
        Me.lstFpgCodigo.SelectedValue = 0
        Me.edtVlrTotal.Text = ""
        Me.lstfuncodigo.SelectedValue = 0
    End Sub


    ''' <summary>
    ''' Each list value is read as a Double, and 0 becomes "" while anything else becomes "certo",
    ''' so the "nulo" rule sees only whether a choice was made. For example, a payment form left on
    ''' its placeholder gives "0", which reads as 0.0, so "" is passed for "Forma Pagamento". Only
    ''' the last call, for the amount, passes "finaliza".
    ''' </summary>
    Public Sub validacampos()
        Dim classificacao As String
        If CType(Me.lstClsDescricao.SelectedItem.Value, Double) = 0 Then
            classificacao = ""
        Else
            classificacao = "certo"
        End If
        Dim descricaotitulo As String
        If CType(Me.lstTicDescricao.SelectedItem.Value, Double) = 0 Then
            descricaotitulo = ""
        Else
            descricaotitulo = "certo"
        End If


        Dim funcionario As String
        If CType(Me.lstfuncodigo.SelectedItem.Value, Double) = 0 Then
            funcionario = ""
        Else
            funcionario = "certo"
        End If

        Dim formapagamento As String
        If CType(Me.lstFpgCodigo.SelectedItem.Value, Double) = 0 Then
            formapagamento = ""
        Else
            formapagamento = "certo"
        End If

        ' Visual Basic does not treat \n as an escape sequence, so the backslash and the n are
        ' passed on as two characters.
        Dim mensagemCabecalho As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        Me.Validacao.allvalidator(formapagamento, "nulo", "Forma Pagamento", "", mensagemCabecalho)
        Me.Validacao.allvalidator(funcionario, "nulo", "Funcionário", "", mensagemCabecalho)
        Me.Validacao.allvalidator(classificacao, "nulo", "Classificação", "", mensagemCabecalho)
        Me.Validacao.allvalidator(descricaotitulo, "nulo", "Descricao Titulo", "", mensagemCabecalho)

        Me.Validacao.allvalidator(edtVlrTotal.Text, "nulo", "Valor Total a Pagar", "finaliza", mensagemCabecalho)

    End Sub

    ''' <summary>
    ''' Used when the page opens with a parent plan: the link back to the plan is on, and BtnItens
    ''' stays off.
    ''' </summary>
    Public Sub HabilitaBotoes()
        Me.BtnItens.Enabled = False
        Me.btnPlano.Enabled = True
    End Sub


    ''' <summary>
    ''' Both navigation buttons are off until a parent plan code has been received.
    ''' </summary>
    Public Sub DesabilitaBotoes()
        Me.BtnItens.Enabled = False
        Me.btnPlano.Enabled = False
    End Sub

    ''' <summary>
    ''' Changing the classification rebuilds the title list for the new classification.
    ''' </summary>
    Private Sub lstClsDescricao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstClsDescricao.SelectedIndexChanged
        PopulaDescricaotitulo()
    End Sub
    ''' <summary>
    ''' The classification code is converted to a Double and formatted with the invariant culture,
    ''' so a selected value of "5" puts "where clscodigo=5" into the query whatever the server's
    ''' locale. After the list is filled, its placeholder is added and selected again.
    ''' </summary>
    Public Sub PopulaDescricaotitulo()
        'classificacao
        If Not CType(Me.lstClsDescricao.SelectedValue, Double) = 0 And Not Me.lstClsDescricao.SelectedValue = "" Then
            Me.RotinasDll.ShowList("SELECT ticcodigo , ticdescricao" _
                                       + " FROM descricaotitulo" _
                                       + " where clscodigo=" & CType(Me.Validacao.nulo(Me.lstClsDescricao.SelectedValue, 0), Double).ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                       & "  ORDER BY ticdescricao", _
                                       "banco", Me.lstTicDescricao, "ticDescricao", "ticcodigo")
            Me.RotinasDll.InserirList(Me.lstTicDescricao, "Selecione uma opção", 0)
            Me.lstTicDescricao.SelectedValue = 0
        Else
            Me.ClientScripts.ClientAlert("Selecione uma Classificação para poder selecionar a descrição  !")
        End If
    End Sub

    ''' <summary>
    ''' Nothing is loaded while the grid is hidden. The grid is bound directly to the open reader,
    ''' and a missing parent code falls back to 0. Because the connection is closed only when it is
    ''' still open, this covers a failure in Open as well as a failure in binding; on error the
    ''' whole toolbar is also turned off.
    ''' </summary>
    Public Sub CarregaDbgrid()
        If Me.DgPesquisa.Visible Then
            Me.RotinasDll.ExecSql("banco", "StpWebMostraPlanoContaItemDataGrid", "StoredProcedure")
            Me.RotinasDll.AddValue("@plcCodigo", Me.Validacao.nulo(Me.lblplccodigo.Text, 0), SqlDbType.Int)
            Try
                Me.RotinasDll.Comando.Connection.Open()
                Me.dr = Me.RotinasDll.Comando.ExecuteReader
                Me.DgPesquisa.DataSource = Me.dr
                Me.DgPesquisa.DataBind()
            Catch ex As Exception
                Me.ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                Me.RotinasDll.Comando.Connection.Close()

            End If
        End If
    End Sub

    Private Sub btnPlano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlano.Click
        ' Goes back to the parent plan page without the pesquisa flag.
        Response.Redirect("planoconta.aspx?plccodigo=" & Me.lblplccodigo.Text)
    End Sub

    ''' <summary>
    ''' The grid's item command handler: the first cell of the clicked row, trimmed of trailing
    ''' spaces, becomes the item code. The record is then loaded and shown read-only with the
    ''' toolbar in display state.
    ''' </summary>
    Public Sub RetornacLIENTE(ByVal source As Object, ByVal e As DataGridCommandEventArgs)
        Me.lblstatus.Text = ""
        Me.lblpcicodigo.Text = RTrim(e.Item.Cells(0).Text + " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    Public Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)
    End Sub

End Class
