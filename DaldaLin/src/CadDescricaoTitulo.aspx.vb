Imports System.Data.SqlClient

''' <summary>
''' Page for keeping title descriptions. Each database call prepares RotinasDll.Comando with
''' ExecSql, adds its parameters with AddValue, and then opens, executes and closes that same
''' command's connection.
''' </summary>
Public Class CadDescricaoTitulo
    Inherits System.Web.UI.Page

    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' One reader shared by the grid, save and display routines. Each call overwrites it.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the edit mode across postbacks: "I" for insert, "A" for alter, and empty when neither.
    ''' </summary>
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Key of the record being shown. Empty or "0" means no record is selected.
    ''' </summary>
    Protected WithEvents lbltICCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents lblFlagSituacao As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents edtTicDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstClsCodigo As System.Web.UI.WebControls.DropDownList

#Region " Código gerado pelo Web Form Designer "

    'NOTA: o Web Form Designer requer o seguinte espaço reservado para
    'colocação da declaração. Não o exclua nem o mova.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O método InitializeComponent é necessário para suporte no projeto do Web Form Designer
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    'Rotina de carregamento da página
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            botoesCadastro()
            DESABILITACAMPOS()
            PopulaList()
        End If
        ' This runs on every request, postbacks included, so the grid is rebound before any button
        ' handler runs. Handlers that change data call CarregaDbgrid again so the grid shows their
        ' result.
        CarregaDbgrid()
    End Sub

    '****************************************************
    '*** Sessão de rotinas de conversão e manipulação ***
    '****************************************************

    'Rotina de conversão de variável flag basoada no database D3
    Function ConvertFlag(ByVal flag)
        'Para uma conversão correta as flags texto deverão ter apenas uma letra ex: F - falso |  V -verdadeiro
        Select Case UCase(flag)
            ' Only "F", in either case, gives False. Every other value, including an empty one,
            ' gives True.
            Case "F"
                ConvertFlag = False
            Case Else
                ConvertFlag = True
        End Select
    End Function

    '****************************************************************
    '*** Sessão de rotinas de tratamento de botões e navegabilidade ***
    '****************************************************************

    Function botoesCadastro()
        'Essa função é usada para ajeitar os botões sempre que entrar na página pela primeira vez
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Turns every button off after the grid fails to load.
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

    Function BotoesMostrar()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = True
        btnExcluir.Enabled = True
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = True
        btnCancelar.Enabled = True
        btnPesquisar.Enabled = False
    End Function

    '*************************************************
    '*** Tratamento dos botões e acessos à Base  ***
    '*************************************************

    Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)

    End Sub

    'Chama rotina de limpeza de campos
    ' Chama rotina que habilita os campos edita e muda status para Incluir
    Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = "" 'Limpa status
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        ' LimpaTela empties lbltICCodigo, so the save is sent as a new record with code 0.
        LimpaTela()
    End Sub

    'Chama rotina que habilita os campos edita e muda status para Alterar
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = "" 'Limpa status
        ' lbltICCodigo keeps the code picked from the grid, so the save targets that record.
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    'Chama Funcao Excluir
    ' Chama rotina que desabilita os campos, limpa os campos, atualiza o dbgrid
    ' e muda status para Incluir pela rotina ExcluirClick
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = "" 'Limpa status
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            ' LimpaTela must stay after ExcluiRegistro, because the delete reads the record code from
            ' lbltICCodigo.
            LimpaTela()
        End If
        DESABILITACAMPOS()
    End Sub

    'Chama Rotinas para Salvar o Registro
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
        validacampos()
        ' A Result of -1 stops the save. Fields and buttons then stay in edit mode so the user can
        ' correct the input.
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
            End If
        End If
    End Sub

    'Rotina de Pesquisa.
    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)

    End Sub

    'Rotina de cancelamento
    Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = "" 'Limpa status
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    '*************************************************
    '*** Sessão de rotinas de ação com a Base  ***
    '*************************************************
    Function GravaRegistro() As Boolean
        RotinasDll.ExecSql("BANCO", "stpWebGravaDescricaoTitulo", "StoredProcedure")

        'Adiciona os parâmetros que serão utilizados na inserção ou alteração
        RotinasDll.AddValue("@TicCodigo", Validacao.nulo(RTrim(lbltICCodigo.Text), 0), System.Data.SqlDbType.Int)
        RotinasDll.AddValue("@TicDescricao", Validacao.nulo(edtTicDescricao.Text, ""), System.Data.SqlDbType.Char)
        ' A status option must be chosen before saving, since SelectedItem is read directly and
        ' this line sits outside the Try.
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbFlagSituacao.SelectedItem.Value, ""), System.Data.SqlDbType.Char)
        RotinasDll.AddValue("@ClsCodigo", Validacao.nulo(lstClsCodigo.SelectedValue, ""), System.Data.SqlDbType.Char)
        ' "I" makes the procedure insert and "A" makes it update. Only btnIncluirClick and
        ' btnAlterarClick set this flag.
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), System.Data.SqlDbType.Char)


        'Abre a conexão com a base e envia os dados
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()

            ' A returned row is the only sign the procedure wrote the record. An empty result set
            ' is reported as a failed save without raising an error.
            If dr.Read() Then 'Caso o ponteiro aponte para um conjunto de dados, a iclusão/edição foi realizada
                'Se o cara digitou I alert(Incluido com sucesso)
                'Se o cara digitou A alert(ALTERADO com sucesso)

                If RTrim(edtflagincatu.Text) = "I" Then
                    ' On insert, the new key comes back in the "Codigo" column.
                    lbltICCodigo.Text = dr.Item("Codigo") 'Retorna o código para a tela
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else 'Caso o ponteiro retorne vazio, erro na inclusão/alteração
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' This line sits after the Try, so the connection is closed whether the call succeeded or
        ' failed.
        RotinasDll.Comando.Connection.Close() 'Fechando conexão com a base

    End Function
    Function ExcluiRegistro() As Boolean

        ' A record counts as selected only when the code label is neither empty nor "0". Both
        ' checks are evaluated, since And does not short-circuit.
        If (RTrim(lbltICCodigo.Text) <> "") And lbltICCodigo.Text <> "0" Then

            RotinasDll.ExecSql("banco", "stpWebExcluiDescricaoTitulo", "StoredProcedure")
            RotinasDll.AddValue("@tICCodigo", lbltICCodigo.Text, System.Data.SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                ' Nothing is read from the result, so any call that does not throw is reported as
                ' a successful delete.
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' After a failed delete, the record is reloaded into the fields.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close() 'Fechando conexão com a base
        Else
            ClientScripts.ClientAlert("Título não selecionado!")
        End If
    End Function

    Sub PopulaList()

        RotinasDll.ShowList("SELECT clsCodigo, clsDescricao FROM classificacao ORDER BY clsDescricao", "banco", lstClsCodigo, "clsDescricao", "clsCodigo")
        RotinasDll.InserirList(lstClsCodigo, "Selecione uma opção", 0)
        ' This line and LimpaTela both select value 0, so the placeholder added above must carry
        ' that value.
        lstClsCodigo.SelectedValue = 0

    End Sub

    Sub CarregaDbgrid()
        'Rotina para leitura do banco de dados e carregamento de dbgrids

        'Prepara o Select
        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraDescricaoTituloDataGrid", "StoredProcedure")
            'Inicializa a conexão com a base
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()

                ' The reader is bound while the connection is still open. It is closed only after
                ' DataBind has read every row.
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try

            'Caso a conexão não esteja fechada, fecha a conexão com a base
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If

    End Sub

    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'Rotina de retorno da clicada no Grid

        lblstatus.Text = "" 'Limpa status
        ' Cell 0 of the clicked row holds the record code.
        lbltICCodigo.Text = RTrim(e.Item.Cells(0).Text & " ") 'Pega o Codigo clicado e se joga no text
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()

    End Sub

    Sub MOSTRADADOS()
        'Rotina que executa um Select na Base acessando os dados do registro desejado para exibí-los.
        If (RTrim(lbltICCodigo.Text) <> "") And (RTrim(lbltICCodigo.Text) <> "0") Then

            'Parâmetros de leitura do Procedure armazenado
            RotinasDll.ExecSql("banco", "StpWebMostraDescricaoTitulo", "StoredProcedure")
            RotinasDll.AddValue("@tICCodigo", lbltICCodigo.Text, System.Data.SqlDbType.Int)
            Try
                'Abre a conexão com a base e mostra o DataGrid
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()

                'dr.Read é usado justamente para verificar se retorna dados ou não
                If dr.Read() Then
                    edtTicDescricao.Text = RTrim(dr.Item("TicDescricao") & " ")
                    lstClsCodigo.SelectedValue = RTrim(dr.Item("Clscodigo") & " ")
                    rdbFlagSituacao.SelectedValue = RTrim(dr.Item("FlagSituacao") & " ")
                Else
                    ClientScripts.ClientAlert("Título Não Encontrado")
                End If

            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            'Fecha a conexão com a base
            RotinasDll.Comando.Connection.Close()
        End If

    End Sub

    '****************************************************************
    '*** Sessão de rotinas de tratamento de Edição ***
    '****************************************************************

    Sub DESABILITACAMPOS()
        'Rotina que desabilita os campos.
        edtTicDescricao.Enabled = False
        lstClsCodigo.Enabled = False
        rdbFlagSituacao.Enabled = False

    End Sub

    Sub hABILITACAMPOS()

        'Rotina que habilita os campos.
        edtTicDescricao.Enabled = True
        lstClsCodigo.Enabled = True
        rdbFlagSituacao.Enabled = True
    End Sub

    Sub LimpaTela()
        'Rotina que limpa os campos edita da tela

        edtTicDescricao.Text = ""
        lbltICCodigo.Text = ""
        lstClsCodigo.SelectedValue = 0
    End Sub

    Sub validacampos()
        Dim msg As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        Validacao.allvalidator(lstClsCodigo.SelectedItem.Value, "nulo", "Classificação", "", msg)
        Validacao.allvalidator(edtTicDescricao.Text, "nulo", "Título", "finaliza", msg)

    End Sub
End Class
