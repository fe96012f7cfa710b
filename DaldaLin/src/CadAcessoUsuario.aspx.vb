Imports System.Data.SqlClient

''' <summary>
''' Maintains user records (login, name, password and profile) through stored procedures on the
''' "Banco" connection, with the page switching modes by enabling and disabling buttons. On first
''' load the fields are disabled and only Incluir may be enabled. Clicking a grid row (RetornaDados)
''' fills the fields and enables Incluir, Alterar and Excluir according to the menu flags. Incluir
''' or Alterar writes "I" or "A" into the hidden edtFlagIncAtu and leaves only Salvar and Cancelar
''' usable. Salvar validates the fields, and then GravaRegistro sends that flag with the field
''' values, so a save depends on one of those clicks having set the mode in an earlier postback.
''' </summary>
Public Class CadAcessoUsuario
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' A page instance lives for one request, so these helpers are rebuilt each time. Every
    ''' database method calls ExecSql, then AddValue, and only then opens Comando's connection, so
    ''' that order must be kept.
    ''' </summary>
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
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

#Region " Código gerado pelo Web Forms Designer "

    'Esta chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Holds the edit mode across postbacks: "I" for a new user, "A" for an alteration, and empty
    ''' after Cancelar.
    ''' </summary>
    Protected WithEvents edtFlagIncAtu As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblTitulo As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuNome As System.Web.UI.WebControls.Label
    Protected WithEvents edtUsuNome As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuLogin As System.Web.UI.WebControls.Label
    Protected WithEvents edtUsuLogin As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNewSenha As System.Web.UI.WebControls.Label
    Protected WithEvents edtNewSenha As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPerCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents lstPerCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkDgConsulta As System.Web.UI.WebControls.LinkButton
    Protected WithEvents dgConsulta As System.Web.UI.WebControls.DataGrid
    Protected WithEvents PanelGrid As System.Web.UI.WebControls.Panel
    Protected WithEvents edtususenha As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Receives the selected row's login in RetornaDados.
    ''' </summary>
    Protected WithEvents edtvarusucodusuario As System.Web.UI.HtmlControls.HtmlInputHidden

    'OBSERVAÇÃO: a instrução a seguir é exigida pelo Web Form Designer.
    'Não a modifique.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o método InitializeComponent é necessário para a disposição do Web Form Designer
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The setup runs only on the first request, because on postbacks the controls keep their
    ''' state. The delete confirmation is attached on every request, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            botoesCadastro()
            MenuSecundario_Liberado()
            webforms.DisableFields(Me)
            PreencheList()
            Me.dgConsulta.Visible = False
        End If
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")
    End Sub
    ''' <summary>
    ''' Only "F" or "f" gives False, and any other character gives True. For example, Mid of a flag
    ''' string that is too short gives no "F", so the button ends up enabled.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then Return False Else Return True
    End Function
    ''' <summary>
    ''' Only Incluir depends on the menu, through the first character of GetBotoesCadastro. For
    ''' example, "F…" leaves every button disabled.
    ''' </summary>
    Function botoesCadastro()
        Me.btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Disables every button after a database error, so the user has to start again from a clean
    ''' state.
    ''' </summary>
    Function BotoesErro()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    Function BotoesAlterar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Characters 1–3 of GetBotoesMostrar map to Incluir, Alterar and Excluir. For example, "TFT"
    ''' enables Incluir and Excluir and disables Alterar.
    ''' </summary>
    Function BotoesMostrar()
        Me.btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        Me.btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        Me.btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Reads positions 4 and 5 of GetBotoesSalvar for Salvar and Cancelar. A string shorter than
    ''' five characters therefore enables both, through ConvertFlag.
    ''' </summary>
    Function botoesSalvar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        Me.btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' A one-argument Response.Redirect ends the current response, so nothing on the page runs
    ''' after it.
    ''' </summary>
    Sub gotoAcesso(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("CadAcesso.aspx?")
    End Sub
    Sub gotoPerfil(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("CadAcessoPerfil.aspx?")
    End Sub
    Sub gotoUsuario(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("CadAcessoUsuario.aspx?")
    End Sub
    Sub gotoSair(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("Principal.aspx?")
    End Sub
    Sub MenuSecundario_Cadastro()
    End Sub
    Sub MenuSecundario_Liberado()
    End Sub
    ''' <summary>
    ''' The mode flag is set before the fields open. The grid is disabled so a row click cannot
    ''' overwrite the form while a new user is being typed.
    ''' </summary>
    Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        Me.lblstatus.text = ""
        Me.edtFlagIncAtu.value = "I"
        MenuSecundario_Cadastro()
        botoesSalvar()
        LimpaTela()
        webforms.EnabledFields(Me)
        Me.dgConsulta.Enabled = False
    End Sub
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        Me.lblstatus.text = ""
        Me.edtFlagIncAtu.value = "A"
        botoesSalvar()
        Me.dgConsulta.Enabled = False
        MenuSecundario_Cadastro()
        webforms.EnabledFields(Me)
        Me.edtUsuLogin.Enabled = False
    End Sub
    ''' <summary>
    ''' ExcluiRegistro already resets the screen on every path. Only a successful delete also clears
    ''' the fields and disables the drop-down lists here.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        If ExcluiRegistro() Then
            webforms.ClearFields(Me)
            webforms.DisableFields(Me)
            webforms.DisableDropDownlist(Me)
            botoesCadastro()
            ClientScripts.ClientAlert("Usuário Excluido do Sistema com Sucesso !!")
        End If
    End Sub
    ''' <summary>
    ''' A Result of -1 from Validacao means a required field was empty, so nothing is written.
    ''' </summary>
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ValidaCampos()
        If Validacao.Result <> -1 Then
            If gravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                webforms.DisableFields(Me)
                MenuSecundario_Liberado()
            End If
        End If
    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Clearing the flag and re-enabling the grid returns the page to browse mode.
    ''' </summary>
    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        Me.edtFlagIncAtu.value = ""
        Me.lblstatus.text = ""
        LimpaTela()
        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
        Me.dgConsulta.Enabled = True
    End Sub

    ''' <summary>
    ''' Campos builds the alert text. The "\n" is two literal characters, not a VB line break, and
    ''' the last call passes "finaliza".
    ''' </summary>
    Sub ValidaCampos()
        Dim Campos As String
        Campos = "Atenção! Os campos abaixo são obrigatórios:  " & "\n "
        Validacao.allvalidator(edtUsuLogin.text, "nulo", "Código", "", Campos)
        Validacao.allvalidator(edtUsuNome.text, "nulo", "Nome", "", Campos)
        Validacao.allvalidator(Me.lstPerCodigo.selecteditem.value, "nulo", "Perfil", "finaliza", Campos)
    End Sub
    ''' <summary>
    ''' Runs from edtUsuLogin_TextChanged. A parameterised count of matching logins that is non-zero
    ''' produces an alert and empties the login box, so the user must enter another login.
    ''' </summary>
    Sub verifica_login()
        Dim cmd_select
        cmd_select = "select  count(usulogin) as contador from sgusuario where usulogin=@UsuLogin"
        RotinasDll.ExecSql("Banco", cmd_select, "text")
        RotinasDll.AddValue("@UsuLogin", LTrim(RTrim(edtUsuLogin.Text)), SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            If dr.Read() Then
                ' A count of zero, with 0 as the fallback given to Validacao.nulo for a null,
                ' means the login is free and nothing happens.
                If Validacao.nulo(dr("contador"), 0) = 0 Then
                Else
                    ClientScripts.ClientAlert("Login de usuário '" & LTrim(RTrim(edtUsuLogin.Text)) & "' já cadastrado no sistema ! Informe outro !")
                    edtUsuLogin.Text = ""
                End If
            End If
            RotinasDll.Comando.Connection.Close()
        Catch ex As Exception
            ClientScripts.ClientAlert("Problema na validação do login")
            BotoesErro()
            RotinasDll.Comando.Connection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The return value starts as False and becomes True only after the procedure runs without an
    ''' exception. Only then does the screen reset and the grid reload.
    ''' </summary>
    Function GravaRegistro() As Boolean
        RotinasDll.ExecSql("Banco", "stpWebGravaSgUsuario", "StoredProcedure")
        RotinasDll.AddValue("@FlagIncAtu", Me.edtFlagIncAtu.value, SqlDbType.Char)
        RotinasDll.AddValue("@UsuLogin", Me.edtUsuLogin.Text, SqlDbType.Char)
        RotinasDll.AddValue("@UsuNome", Me.edtUsuNome.Text, SqlDbType.Char)
        ' An empty new-password box sends the hidden edtususenha value instead of a new password.
        If edtNewSenha.Text = "" Then
            ' edtususenha never carries the stored password to the browser: sent empty, the procedure keeps the stored one
            RotinasDll.AddValue("@UsuSenha", Me.edtususenha.Value, SqlDbType.Char)
        Else
            RotinasDll.AddValue("@UsuSenha", Me.edtNewSenha.Text, SqlDbType.Char)
        End If
        RotinasDll.AddValue("@Percodigo", Me.lstPerCodigo.SelectedItem.Value, SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.Open()
            ' An error raised by the procedure arrives here as an exception, and its message is
            ' shown to the user.
            RotinasDll.Comando.ExecuteReader()
            If Me.edtFlagIncAtu.value = "I" Then
                ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
            Else
                ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                If UCase(RTrim(util.PegarParametro(Context.User.Identity.Name, 2))) = UCase(RTrim(Me.edtUsuLogin.Text)) Then
                End If
                ClientScripts.ClientAlert("Informações do Usuário Alteradas com sucesso!")
            End If
            GravaRegistro = True

        Catch ex As Exception
            ClientScripts.ClientAlert(ex.Message)
            botoesCadastro()
        End Try
        ' The connection is closed only if it is still open, because Open itself may have failed
        ' before it connected.
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
        If GravaRegistro Then
            LimpaTela()
            CarregaDbgrid()
            botoesCadastro()
            webforms.DisableFields(Me)
            MenuSecundario_Liberado()
            Me.dgConsulta.Enabled = True
        End If
    End Function
    ''' <summary>
    ''' A delete needs a login in the box. Whatever happens, the closing steps reset the buttons
    ''' from the menu flags, which replaces any state set by BotoesErro, and then reload the grid
    ''' and clear the form.
    ''' </summary>
    Function ExcluiRegistro() As Boolean
        If Me.edtUsuLogin.Text <> "" Then
            RotinasDll.ExecSql("Banco", "stpWebExcluiSgUsuario", "StoredProcedure")
            RotinasDll.AddValue("@UsuLogin", Me.edtUsuLogin.Text, SqlDbType.Char)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True

            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
        Else
            ClientScripts.ClientAlert("Registro não selecionado!")
        End If
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
        botoesCadastro()
        CarregaDbgrid()
        LimpaTela()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Function
    ''' <summary>
    ''' The grid is queried only while it is visible, so a hidden grid costs no database call.
    ''' </summary>
    Sub CarregaDbgrid()
        If Me.dgConsulta.Visible = True Then
            RotinasDll.ExecSql("Banco", "stpWebMostraSgUsuario", "StoredProcedure")
            ' The first parameter of the identity name is sent with apostrophes turned into
            ' spaces. For example, "o'neil" becomes "o neil".
            RotinasDll.AddValue("@UsuLogin", Replace(util.PegarParametro(Context.User.Identity.Name, 1), "'", " "), SqlDbType.Char)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                ' The reader is bound directly, so DataBind must finish before the connection is
                ' closed below.
                Me.dgConsulta.DataSource = dr
                Me.dgConsulta.DataBind()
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
    Sub PreencheList()
        ' The list shows perdescricao and submits percodigo.
        RotinasDll.ShowList("select perdescricao, percodigo from sgperfil order by perdescricao", "Banco", Me.lstPerCodigo, "perdescricao", "percodigo")
        ' The blank " " entry is the default selection that LimpaTela restores.
        Me.lstPerCodigo.Items.Add(" ")
        webforms.SelectListValue(Me.lstPerCodigo, " ", "text")
    End Sub
    ''' <summary>
    ''' Cells 1, 2 and 4 of the clicked row supply the login, the name and the profile description.
    ''' The profile is matched by its text, not by percodigo.
    ''' </summary>
    Sub RetornaDados(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Me.lblstatus.text = ""
        Me.edtvarusucodusuario.value = RTrim(e.Item.Cells(1).Text & " ")
        Me.edtUsuLogin.Text = RTrim(e.Item.Cells(1).Text & " ")
        Me.edtUsuNome.Text = RTrim(e.Item.Cells(2).Text & " ")
        webforms.SelectListValue(Me.lstPerCodigo, RTrim(e.Item.Cells(4).Text & " "), "text")
        BotoesMostrar()
    End Sub
    Sub LimpaTela()
        Me.edtUsuLogin.text = ""
        Me.edtUsuNome.text = ""
        Me.edtususenha.value = ""
        webforms.SelectListValue(Me.lstPerCodigo, " ", "text")
    End Sub
    ''' <summary>
    ''' A disabled profile list stands for browse mode, so the grid toggles only while no edit is
    ''' open. Showing the grid also reloads it, while hiding it runs no query.
    ''' </summary>
    Sub HabilitaGrid(ByVal obj As Object, ByVal e As System.EventArgs)
        If Not Me.lstPerCodigo.Enabled Then
            If Me.dgConsulta.Visible = False Then
                Me.dgConsulta.Visible = True
                Me.lnkDgConsulta.text = "Ocultar Relação de Usuários"
                CarregaDbgrid()
            Else
                Me.dgConsulta.Visible = False
                Me.lnkDgConsulta.text = "Exibir Relação de Usuários"
            End If
        End If
    End Sub
    ''' <summary>
    ''' The login is checked on the postback that follows a change to its text. In Alterar mode the
    ''' box is disabled, so this check runs only when the login is typed in browse mode or on
    ''' Incluir.
    ''' </summary>
    Private Sub edtUsuLogin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edtUsuLogin.TextChanged
        verifica_login()
    End Sub
End Class
