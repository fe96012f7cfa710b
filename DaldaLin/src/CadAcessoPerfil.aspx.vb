' Maintains access profiles, each a code and a description, through stored procedures run on the
' shared RotinasDll command. The hidden edtFlagIncAtu field carries the edit mode across
' postbacks: Incluir sets "I", Alterar sets "A", and Salvar validates the fields and then passes
' that flag to the save procedure. Button states come from flag strings returned by menu and
' turned into booleans by ConvertFlag. The grid lists the profiles, and clicking a row copies its
' values into the edit fields through RetornaDados. Each database step calls ExecSql, then
' AddValue for each parameter, then opens the command's connection, executes it and closes it, in
' that order.
Imports System.data.sqlclient
Public Class CadAcessoPerfil
    Inherits System.Web.UI.Page
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Holds the reader that CarregaDbgrid binds to the grid; it is a field, so it lives only for
    ''' the current request.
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
    Public btnAcesso As System.Web.UI.WebControls.Button
    Public btnPerfil As System.Web.UI.WebControls.Button
    Public btnUsuario As System.Web.UI.WebControls.Button


#Region " Código gerado pelo Web Form Designer "

    'Essa chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds the edit mode between postbacks: "I" while including, "A" while altering, and empty
    ''' after a delete.
    ''' </summary>
    Protected WithEvents edtFlagIncAtu As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel

    Protected WithEvents dgConsulta As System.Web.UI.WebControls.DataGrid
    Protected WithEvents PanelGrid As System.Web.UI.WebControls.Panel
    Protected WithEvents lnkDgConsulta As System.Web.UI.WebControls.LinkButton
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esse método.
        'Não o modifique com o editor de código.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents edtPerDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPerDescricao As System.Web.UI.WebControls.Label
    Protected WithEvents edtPerCodigo As System.Web.UI.WebControls.TextBox

    Protected WithEvents lblPerCodigo As System.Web.UI.WebControls.Label

    Protected WithEvents lblTitulo As System.Web.UI.WebControls.Label
    Protected WithEvents Hidden1 As System.Web.UI.HtmlControls.HtmlInputHidden


    ''' <summary>
    ''' The first load only sets up the initial buttons, locks the fields and hides the grid, so the
    ''' list is not queried until it is asked for.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzir aqui o código de usuário para inicializar a página
        If IsPostBack = False Then
            botoesCadastro()
            HabilitaBotoes()
            DesabilitaCampos()
            dgConsulta.Visible = False
        End If
        ' This runs outside the IsPostBack check, so the delete confirmation is attached to
        ' btnExcluir on every request.
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")
    End Sub

#Region "BARRA DE BOTÕES"
    ''' <summary>
    ''' Any value other than "F", in either case, gives True: "f" gives False, while "T" or "X" give
    ''' True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) <> "F" Then
            ConvertFlag = True
        Else
            ConvertFlag = False
        End If
    End Function

    ''' <summary>
    ''' The initial state: only Incluir can be enabled, taken from the first character of the menu's
    ''' cadastro flags.
    ''' </summary>
    Function botoesCadastro() 'INICIAL
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro(), 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Turns every button off after a database error, so nothing more can be done until the user
    ''' navigates or reloads.
    ''' </summary>
    Function BotoesErro() 'NA GERAÇÃO DE ERRO
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Every button is turned off here, the same as in BotoesErro.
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
    ''' Used once a row is shown: characters 1, 2 and 3 of the menu's flag string enable Incluir,
    ''' Alterar and Excluir.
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
    ''' While editing, only Salvar and Cancelar may be on, taken from characters 4 and 5 of the
    ''' menu's flag string.
    ''' </summary>
    Function botoesSalvar() 'NA INCLUSÃO/ALTERAÇÃO
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 5, 1))
        btnPesquisar.Enabled = False
    End Function
    Sub gotoAcesso(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacesso.aspx?")
    End Sub
    Sub gotoPerfil(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacessoperfil.aspx?")
    End Sub
    Sub gotoUsuario(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacessousuario.aspx?")
    End Sub
    Sub gotoSair(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Principal.aspx?")
    End Sub
    Sub DesabilitaBotoes()
    End Sub
    Sub HabilitaBotoes()
    End Sub
    ''' <summary>
    ''' The fields are cleared and unlocked, and the grid is disabled so that a row click cannot
    ''' overwrite the new entry.
    ''' </summary>
    Sub btnIncluirClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtFlagIncAtu.Value = "I" 'FLAG DE INCLUSÃO
        DesabilitaBotoes()
        botoesSalvar()
        LimpaTela()
        HabilitaCampos()
        dgConsulta.Enabled = False
    End Sub
    ''' <summary>
    ''' The fields are kept as loaded from the grid, and the code field is locked so that the key
    ''' sent to the save procedure stays the same.
    ''' </summary>
    Sub btnAlterarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtFlagIncAtu.Value = "A" 'FLAG DE ALTERACAO
        botoesSalvar()
        dgConsulta.Enabled = False
        DesabilitaBotoes()
        HabilitaCampos()
        edtPerCodigo.Enabled = False  'CHAVE PRIMÁRIA

    End Sub
    ''' <summary>
    ''' The buttons are reset before the delete runs; if the delete fails, ExcluiRegistro calls
    ''' BotoesErro and overrides this state.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtFlagIncAtu.Value = ""  'LIMPA FLAG
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()   'ATUALIZA O DBGRID
            LimpaTela()
            DesabilitaCampos()
            HabilitaBotoes()
        End If
    End Sub
    ''' <summary>
    ''' Saving goes ahead only when the validator's Result is not -1, and the form is reset and the
    ''' grid reloaded only when the save succeeds.
    ''' </summary>
    Sub btnSalvarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        ValidaCampos()
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                LimpaTela()
                CarregaDbgrid()  'ATUALIZA O DBGRID
                botoesCadastro()
                DesabilitaCampos()
                HabilitaBotoes()
                dgConsulta.Enabled = True
            End If
        End If
    End Sub
    Sub btnPesquisarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' With flag "I" the new entry is dropped; any other flag ("A" or empty) restores the shown
    ''' row's buttons.
    ''' </summary>
    Sub btnCancelarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        If edtFlagIncAtu.Value = "I" Then 'IF É INCLUSÃO
            LimpaTela()
            botoesCadastro()
        Else
            MostraDados()
            BotoesMostrar()
        End If
        ' Fields are locked again whichever branch ran.
        webforms.DisableFields(Me)
        HabilitaBotoes()
        dgConsulta.Enabled = True
    End Sub
#End Region

#Region "VALIDAÇÃO DOS CAMPOS"
    ''' <summary>
    ''' Both fields are checked for empty values into one message; "finaliza" on the second call
    ''' marks it as the last check before Result is read.
    ''' </summary>
    Sub ValidaCampos()
        Dim mensagem As String = "Atenção! Os campos abaixo são obrigatórios:  \n "
        Validacao.allvalidator(edtPerCodigo.Text, "nulo", "Código", "", mensagem)
        Validacao.allvalidator(edtPerDescricao.Text, "nulo", "Descrição", "finaliza", mensagem)
    End Sub
#End Region

#Region "SESSÃO DE BANCO DE DADOS"
    ''' <summary>
    ''' Returns True only when the procedure runs without an exception; otherwise the Function ends
    ''' unset and returns False.
    ''' </summary>
    Function GravaRegistro() As Boolean
        RotinasDll.ExecSql("Banco", "stpWebGravaSgPerfil", "StoredProcedure")
        ' The flag lets a single procedure both insert and update: "I" gives the inclusion
        ' message, and any other value gives the alteration message.
        RotinasDll.AddValue("@FlagIncAtu", edtFlagIncAtu.Value, SqlDbType.Char)
        RotinasDll.AddValue("@PerCodigo", edtPerCodigo.Text, SqlDbType.Char)
        RotinasDll.AddValue("@PerDescricao", edtPerDescricao.Text, SqlDbType.Char)
        ' These three parameters are sent as the fixed value 1 on every save.
        RotinasDll.AddValue("@NivCodigo", 1, SqlDbType.Int)
        RotinasDll.AddValue("@SnvCodigo", 1, SqlDbType.Int)
        RotinasDll.AddValue("@EstCodigo", 1, SqlDbType.Int)
        Try
            RotinasDll.Comando.Connection.Open()
            RotinasDll.Comando.ExecuteReader()
            If edtFlagIncAtu.Value = "I" Then
                ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
            Else
                ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
            End If
            GravaRegistro = True
        Catch ex As Exception
            ClientScripts.ClientAlert(ex.Message)
            ' The buttons fall back to the initial state so the user can start over.
            botoesCadastro() 'DISABLE
        End Try
        ' This closes the connection only when it is open. It runs after the Try, whether or not the call failed.
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
    End Function
    ''' <summary>
    ''' With an empty code, no command is built, the user is alerted, and the result stays False.
    ''' </summary>
    Function ExcluiRegistro() As Boolean
        If edtPerCodigo.Text <> "" Then
            RotinasDll.ExecSql("Banco", "stpWebExcluiSgPerfil", "StoredProcedure")
            RotinasDll.AddValue("@PerCodigo", edtPerCodigo.Text, SqlDbType.Char)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro() 'DISABLE COM ERRO
            End Try
        Else
            ClientScripts.ClientAlert("Registro não selecionado!")
        End If
        ' This close check also runs when no command was built in this call.
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
    End Function
    ''' <summary>
    ''' The list is queried only while the grid is visible, so CarregaDbgrid does nothing after a
    ''' save or delete while the list is hidden.
    ''' </summary>
    Sub CarregaDbgrid()
        If dgConsulta.Visible = True Then
            RotinasDll.ExecSql("Banco", "stpWebMostraSgPerfil", "StoredProcedure")
            ' An empty code is passed as the parameter for the listing.
            RotinasDll.AddValue("@Percodigo", "", SqlDbType.Char)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                ' The reader is bound directly, and DataBind reads it fully before the connection
                ' is closed below.
                dgConsulta.DataSource = dr
                dgConsulta.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub
    Sub MostraDados()
    End Sub
    Sub PreencheListBox()
    End Sub
    ''' <summary>
    ''' The code and description come from the row's second and third cells, with trailing spaces
    ''' removed.
    ''' </summary>
    Sub RetornaDados(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        edtPerCodigo.Text = RTrim(e.Item.Cells(1).Text & " ")
        edtPerDescricao.Text = RTrim(e.Item.Cells(2).Text & " ")
        BotoesMostrar() 'HABILITA BOTÕES
    End Sub
#End Region

#Region " PROCEDIMENTOS NO BANCO DE DADOS "
    Sub LimpaTela()
        edtPerCodigo.Text = ""
        edtPerDescricao.Text = ""
    End Sub
    Sub HabilitaCampos()
        edtPerCodigo.Enabled = True
        edtPerDescricao.Enabled = True
    End Sub
    Sub DesabilitaCampos()
        edtPerCodigo.Enabled = False
        edtPerDescricao.Enabled = False
    End Sub
    ''' <summary>
    ''' The toggle works only while the description field is disabled, so the list cannot be shown
    ''' or hidden during an edit.
    ''' </summary>
    Sub HabilitaGrid(ByVal obj As System.Object, ByVal e As System.EventArgs)
        If Not edtPerDescricao.Enabled Then 'DISABLE DOS CAMPOS
            If Not dgConsulta.Visible Then 'DESABILITADO
                dgConsulta.Visible = True
                lnkDgConsulta.Text = "Ocultar Relação de Perfis"
                ' The grid is made visible before loading, because CarregaDbgrid skips the query
                ' while it is hidden.
                CarregaDbgrid()
            Else
                dgConsulta.Visible = False
                lnkDgConsulta.Text = "Exibir Relação de Perfis"
            End If
        End If
    End Sub
#End Region

End Class
