Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DaldaLin.Library
Imports DaldaLin.Rotinas
Imports DaldaLin.alertas
Imports DaldaLin.util
Imports DaldaLin.menu
Imports DaldaLin.validate
Imports System.Web

''' <summary>
''' Web Forms page that edits the access flags a profile holds for a module. Five dropdowns hold the
''' Inclusao, Alteracao, Consulta, Exclusao and Tela flags, and three check boxes can fill all five
''' at once. Records are saved through stpWebGravaSgAcesso and the grid is reloaded through
''' stpWebMostraSgAcesso, filtered by the selected profile and module. The hidden field
''' edtFlagIncAtu carries the mode ("I" or "A") across postbacks.
''' </summary>
Public Class CadAcesso
    Inherits System.Web.UI.Page
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Shared reader that CarregaDbgrid fills and binds to the grid; it is replaced on every
    ''' reload.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    ''' <summary>
    ''' These button fields are read by the button-state methods on every load, so they must
    ''' reference live controls before Page_Load reaches BotoesErro or botoesSalvar.
    ''' </summary>
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button
    Public btnAcesso As Button
    Public btnPerfil As Button
    Public btnUsuario As Button


#Region " Código gerado pelo Web Form Designer "

    Protected WithEvents lblstatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents dgConsulta As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents PanelGrid As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lsttela As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstexc As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstcon As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstalt As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstinc As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkDgConsulta As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTela As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblExclusao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPesquisa As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAlteracao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInclusao As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTituloResultado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkNegarPermissoes As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lstusuario As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkPermitirTodas As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lstmodulo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblModulo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkIncluirTelas As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lstperfil As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lbllstPerfil As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblperfillogado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPerfil As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblusuariologado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTitulo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents edtFlagIncAtu As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    ''' Método necessário para suporte do Designer - não modifique
    ''' o conteúdo deste método com o editor de códigos.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'OBSERVAÇÃO: a instrução a seguir é exigida pelo Web Form Designer.
    'Não a modifique.
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Runs at page Init, before Load, so anything InitializeComponent wires up is in place before
    ''' Page_Load uses the controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o método a seguir é exigido pelo Web Form Designer
        'Não o modifique com o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    '################################################################################################
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Coloque aqui o código do usuário para inicializar a página

        menu.GetTela()

        ' Runs only on the first request; on postbacks the labels, the profile list and the grid
        ' keep their state through view state.
        If Not IsPostBack Then
            ' Positions 1 and 3 that PegarParametro extracts from the authenticated identity name
            ' fill the user and profile labels.
            lblusuariologado.Text = util.PegarParametro(Context.User.Identity.Name, 1)
            lblperfillogado.Text = util.PegarParametro(Context.User.Identity.Name, 3)
            HabilitaBotoes()
            ' Must run before CarregaDbgrid, because CarregaDbgrid reads lstperfil.SelectedItem
            ' and needs the filled list with GESTOR already selected.
            PreencheListBox()
            CarregaDbgrid()
        End If

        'exclui um registro
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        ' Checa se Nenhum Box e Padrao on Start
        If (RTrim(lstinc.SelectedItem.Value) = "" And RTrim(lstalt.SelectedItem.Value) = "" And RTrim(lstcon.SelectedItem.Value) = "" And RTrim(lstexc.SelectedItem.Value) = "" And RTrim(lsttela.SelectedItem.Value) = "" And Not chkNegarPermissoes.Checked And Not chkPermitirTodas.Checked And Not chkIncluirTelas.Checked) = True Then
            ' Runs on every load, including postbacks, and runs before the click handlers, which
            ' may then override it. If all five dropdown values are blank after trimming and no
            ' check box is ticked, every action button is disabled; otherwise only Save/Cancel
            ' follow the menu flags. For example, lstinc set to "T" with everything else blank
            ' takes the botoesSalvar branch.
            BotoesErro()
        Else
            botoesSalvar()
        End If
    End Sub

    '################################################################################################

#Region " Funções "

    ' Sets the colors of an individual control
    Sub SetInputControlColors(ByVal ctl As WebControl, ByVal backColor As System.Drawing.Color, ByVal foreColor As System.Drawing.Color, ByVal focusBackColor As System.Drawing.Color, ByVal focusForeColor As System.Drawing.Color)

        ' Code inserted at execution on Onfocus
        Dim setFocusStyle As String = String.Format("this.style.backgroundColor = '{0}';this.style.color = '{1}';", _
            focusBackColor.Name, focusForeColor.Name)

        ' Code inserted at execution on Onblur
        Dim setBlurStyle As String
        ' Color.Name supplies the CSS color text, so Color.Yellow becomes 'Yellow' in the script.
        setBlurStyle = String.Format("this.style.backgroundColor = '{0}';this.style.color = '{1}';", _
            backColor.Name, foreColor.Name)

        ' Writes inline JavaScript into the onfocus and onblur attributes, so the color changes
        ' happen in the browser with no postback.
        ctl.Attributes.Add("onfocus", setFocusStyle)
        ctl.Attributes.Add("onblur", setBlurStyle)

    End Sub 'SetInputControlColors

    ' Sets the className of an individual control
    Sub SetInputControlClassName(ByVal ctl As WebControl, ByVal className As String, ByVal focusClassName As String)

        ' Code inserted at execution on Onfocus
        Dim setFocusClass As String = String.Format("this.className = '{0}';", focusClassName)

        ' Code inserted at execution on Onblur
        Dim setBlurClass As String
        ' The same handler pair as SetInputControlColors, but it swaps the CSS class instead of
        ' inline colors, leaving the look to the stylesheet.
        setBlurClass = String.Format("this.className = '{0}';", className)

        ctl.Attributes.Add("onfocus", setFocusClass)
        ctl.Attributes.Add("onblur", setBlurClass)

    End Sub ' SetInputControlClassName

    ' Sets all input controls on an ASP.NET page to have the same focus styles
    Sub SetAllInputControlsColors(ByVal parent As Control, ByVal backColor As System.Drawing.Color, ByVal foreColor As System.Drawing.Color, ByVal focusBackColor As System.Drawing.Color, ByVal focusForeColor As System.Drawing.Color)

        For Each ctl As Control In parent.Controls

            ' Only these five input types are styled. Any other control, including Panels and the
            ' page itself, is searched recursively; the children of a styled input are not
            ' visited. For example, a TextBox inside a Panel on the page is reached at depth two.
            If TypeOf ctl Is TextBox OrElse TypeOf ctl Is ListBox OrElse TypeOf ctl Is RadioButtonList OrElse TypeOf ctl Is CheckBoxList OrElse TypeOf ctl Is DropDownList Then
                SetInputControlColors(CType(ctl, WebControl), backColor, foreColor, focusBackColor, focusForeColor)

            Else
                ' Go one level deeper; for example, if you want to process
                ' control inside a Panel, PlaceHolder, and so forth
                SetAllInputControlsColors(ctl, backColor, foreColor, focusBackColor, focusForeColor)

            End If
        Next

    End Sub 'SetAllInputControlsColors

    'converte o flag F/T para False/True
    Function ConvertFlag(ByVal flag)

        ' Only "F" or "f" gives False; any other value, including "" or "T", gives True. So if Mid
        ' reads past the end of a menu string and returns "", the button ends up enabled.
        If UCase(flag) = "F" Then
            ConvertFlag = False
        Else
            ConvertFlag = True
        End If

    End Function
    '################################################################################################

#End Region

#Region " Botões "

    ''' <summary>
    ''' The first character of the menu's cadastro string decides Incluir; every other action button
    ''' is switched off. The Return Nothing means this and the other button functions are used as
    ''' subs.
    ''' </summary>
    Public Function botoesCadastro()
        ' coloca os botoes na tela de acesso ao sistema (Menu)
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))

        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
        Return Nothing
    End Function

    ''' <summary>
    ''' Disables all six action buttons. Page_Load uses it when no flag has been chosen, and
    ''' btnSalvarClick uses it after a successful save.
    ''' </summary>
    Public Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
        Return Nothing
    End Function

    ''' <summary>
    ''' Disables all six action buttons, the same result as BotoesErro.
    ''' </summary>
    Public Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
        Return Nothing
    End Function

    ''' <summary>
    ''' Characters 1, 2 and 3 of GetBotoesMostrar drive Incluir, Alterar and Excluir. For example,
    ''' "TFT" enables Incluir and Excluir and disables Alterar.
    ''' </summary>
    Public Function BotoesMostrar()
        ' coloca os botoes na tela de acesso ao sistema (Menu)
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))

        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))

        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))

        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
        Return Nothing
    End Function

    ''' <summary>
    ''' Characters 4 and 5 of GetBotoesSalvar drive Salvar and Cancelar. For example, "FFFTF"
    ''' enables only Salvar.
    ''' </summary>
    Public Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = False
        Return Nothing

    End Function

    ''' <summary>
    ''' The redirect reloads this same page as a fresh first request, which resets every control to
    ''' its initial state.
    ''' </summary>
    Public Sub gotoAcesso(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("CadAcesso.aspx?")

    End Sub

    Public Sub gotoPerfil(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("CadAcessoPerfil.aspx?")

    End Sub

    Public Sub gotoUsuario(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("CadAcessoUsuario.aspx?")

    End Sub

    ''' <summary>
    ''' The Acesso button stays off because it points to this page; Perfil and Usuario navigate to
    ''' the sibling screens.
    ''' </summary>
    Public Sub HabilitaBotoes()
        btnAcesso.Enabled = False
        btnPerfil.Enabled = True
        btnUsuario.Enabled = True

    End Sub

    Public Sub DesabilitaBotoes()
        btnAcesso.Enabled = False
        btnPerfil.Enabled = False
        btnUsuario.Enabled = False

    End Sub

    ''' <summary>
    ''' Enters include mode: it marks "I", locks navigation, allows only Save/Cancel, clears the
    ''' flags and disables the grid so no row edit can start mid-insert.
    ''' </summary>
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)

        lblstatus.Text = ""
        edtFlagIncAtu.Value = "I"
        DesabilitaBotoes()
        botoesSalvar()
        LimpaTela()
        dgConsulta.Enabled = False

    End Sub

    ''' <summary>
    ''' Unlike include, it does not call LimpaTela, so the current dropdown and check-box choices
    ''' stay on screen to be saved as an alteration.
    ''' </summary>
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)

        lblstatus.Text = ""
        edtFlagIncAtu.Value = "A"
        botoesSalvar()
        dgConsulta.Enabled = False
        DesabilitaBotoes()
    End Sub

    ''' <summary>
    ''' ExcluiRegistro runs before CarregaDbgrid so that the reloaded grid reflects the removal. The
    ''' mode field is cleared so that a later GravaRegistro would send "A".
    ''' </summary>
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)

        lblstatus.Text = ""
        edtFlagIncAtu.Value = ""
        botoesCadastro()
        ExcluiRegistro()
        CarregaDbgrid()
        LimpaTela()
        webforms.DisableFields(Me)
        HabilitaBotoes()

    End Sub

    ''' <summary>
    ''' Saves only when Validacao.Result is not -1. If GravaRegistro returns False, the page stays
    ''' in its editing state with the grid still disabled.
    ''' </summary>
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)

        ValidaCampos()
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                BotoesErro()
                LimpaTela()
                webforms.EnabledFields(Me)
                HabilitaBotoes()
                dgConsulta.Enabled = True
            End If
        End If
    End Sub

    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Returns the page to browse mode without saving: it clears the flags, restores navigation and
    ''' re-enables the grid.
    ''' </summary>
    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        webforms.EnabledFields(Me)
        HabilitaBotoes()
        dgConsulta.Enabled = True
    End Sub

    Public Sub gotoSair(ByVal obj As Object, ByVal e As EventArgs)

        Response.Redirect("Principal.aspx")

    End Sub

#End Region

#Region " Rotinas "

    Public Sub ValidaCampos()

    End Sub

    Public Function GravaRegistro() As Boolean

        'Valida Perfil Marcado em Incluir Tela
        If chkIncluirTelas.Checked = True Then
            If lstperfil.SelectedItem.Value = "" Then
                ClientScripts.ClientAlert("Perfil TODOS não permitido!")
                Exit Function
            End If
        End If


        ' ExecSql prepares RotinasDll.Comando for the stored procedure on connection "Banco". The
        ' AddValue calls below add parameters to that command, and the Open/ExecuteReader in the
        ' Try uses it.
        RotinasDll.ExecSql("Banco", "stpWebGravaSgAcesso", "StoredProcedure")
        ' Any mode other than "I" is sent as "A". For example, the "" left by a delete, or an
        ' empty field, saves as an alteration.
        RotinasDll.AddValue("@FlagIncAtu", IIf(edtFlagIncAtu.Value = "I", "I", "A"), SqlDbType.Char)

        'coloquei o RTim nos campos, pois no Banco estao como Char() o que completa o restante com espacos.

        RotinasDll.AddValue("@PerCodigo", RTrim(lstperfil.SelectedItem.Value), SqlDbType.Char)
        ' The values are trimmed because the columns are Char and the list values come padded with
        ' spaces.
        RotinasDll.AddValue("@FunCodigo", RTrim(lstmodulo.SelectedItem.Value), SqlDbType.Char)
        RotinasDll.AddValue("@Inclusao", RTrim(lstinc.SelectedItem.Value), SqlDbType.Char)
        RotinasDll.AddValue("@Alteracao", RTrim(lstalt.SelectedItem.Value), SqlDbType.Char)
        RotinasDll.AddValue("@Consulta", RTrim(lstcon.SelectedItem.Value), SqlDbType.Char)
        RotinasDll.AddValue("@Exclusao", RTrim(lstexc.SelectedItem.Value), SqlDbType.Char)
        RotinasDll.AddValue("@Tela", RTrim(lsttela.SelectedItem.Value), SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            ' The returned reader is never read. GravaRegistro = True is reached only if Open and
            ' ExecuteReader raise no exception.
            RotinasDll.Comando.ExecuteReader()


            If edtFlagIncAtu.Value = "I" Then
                ClientScripts.ClientAlert("Inclusão realizada com sucesso!")
            Else
                ClientScripts.ClientAlert("Alteração realizada com sucesso!")
            End If
            GravaRegistro = True

        Catch Excecao As Exception
            ' On failure the database message is shown as an alert and the function returns False.
            ClientScripts.ClientAlert(Excecao.Message())
        End Try

        ' Sits after the Try, so it runs on both the success and the error path.
        RotinasDll.Comando.Connection.Close()
    End Function

    Public Sub ExcluiRegistro()

    End Sub

    Public Sub CarregaDbgrid()

        RotinasDll.ExecSql("Banco", "stpWebMostraSgAcesso", "StoredProcedure")
        RotinasDll.AddValue("@Percodigo", RTrim(lstperfil.SelectedItem.Value), SqlDbType.Char)
        RotinasDll.AddValue("@Funcodigo", RTrim(lstmodulo.SelectedItem.Value), SqlDbType.Char)


        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()

            ' Negar and Permitir are offered only when rows exist for the profile/module pair.
            ' With no rows, the grid is hidden and both check boxes are disabled.
            If dr.HasRows Then
                dgConsulta.DataSource = dr
                ' DataBind consumes the forward-only reader while the connection is open; the
                ' Close below must come after this bind or there would be nothing to read.
                dgConsulta.DataBind()
                dgConsulta.Visible = True
                chkNegarPermissoes.Enabled = True
                chkPermitirTodas.Enabled = True
            Else
                dgConsulta.Visible = False
                chkNegarPermissoes.Enabled = False
                chkPermitirTodas.Enabled = False

            End If

        Catch Excecao As Exception
            ClientScripts.ClientAlert(Excecao.Message())
        End Try

        RotinasDll.Comando.Connection.Close()
    End Sub

    Public Sub MostraDados()

    End Sub

    Public Sub PreencheListBox()

        ' Fills lstperfil from sgperfil, sorted by description, with perdescricao as the shown
        ' text and percodigo as the value.
        RotinasDll.ShowList("select percodigo,perdescricao from sgperfil order by perdescricao", "Banco", lstperfil, "perdescricao", "percodigo")

        'Preenxe List Box 'TODOS' nos Perfis
        lstperfil.Items.Add(New ListItem("TODOS", ""))

        'Seleciona 'GESTOR' como Default na lista
        RotinasDll.SelecionarList(lstperfil, "GESTOR", "text")


    End Sub

    Public Sub AtualizaTela(ByVal obj As Object, ByVal e As EventArgs)
        ' Reloads the grid for the current profile and module without changing any other state.
        CarregaDbgrid()


    End Sub

    Public Sub RetornaDados(ByVal source As Object, ByVal e As DataGridCommandEventArgs)

    End Sub

    Public Sub LimpaTela()
        ' Clear all the dropdown lists
        webforms.SelectListValue(lstinc, " ", "text")
        webforms.SelectListValue(lstalt, " ", "text")
        webforms.SelectListValue(lstcon, " ", "text")
        webforms.SelectListValue(lstexc, " ", "text")
        webforms.SelectListValue(lsttela, " ", "text")

        ' Clear all the Checkbox controls
        chkNegarPermissoes.Checked = False
        chkPermitirTodas.Checked = False
        chkIncluirTelas.Checked = False

        'Habilita Incluir Tela Checkbox
        chkIncluirTelas.Enabled = True

    End Sub

    Public Sub DGConsulta_EditCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dgConsulta.EditCommand
        ' The edit index must be set before rebinding, so that the reloaded row renders in edit
        ' mode.
        dgConsulta.EditItemIndex = e.Item.ItemIndex
        CarregaDbgrid()
        Habilitalist(False)
    End Sub

    Public Sub DGConsulta_CancelCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dgConsulta.CancelCommand
        ' Setting -1 leaves edit mode; the rebind below then redraws every row read-only.
        dgConsulta.EditItemIndex = -1
        Habilitalist(True)
        CarregaDbgrid()
    End Sub

    Public Sub DGConsulta_UpdateCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dgConsulta.UpdateCommand

        ' Always saves in mode "A". The profile comes from lstperfil, while the module and the
        ' five flags come from the controls inside the edited row.
        RotinasDll.ExecSql("Banco", "stpWebGravaSgAcesso", "StoredProcedure")
        RotinasDll.AddValue("@Flagincatu", "A", SqlDbType.Char)
        RotinasDll.AddValue("@PerCodigo", RTrim(lstperfil.SelectedItem.Value), SqlDbType.Char)

        RotinasDll.AddValue("@FunCodigo", CType(e.Item.FindControl("edtNomeTela"), TextBox).Text, SqlDbType.Char)
        ' lstSimNao1 to lstSimNao5 map in order to Inclusao, Alteracao, Consulta, Exclusao and
        ' Tela. Unlike GravaRegistro, these values are not trimmed.
        RotinasDll.AddValue("@Inclusao", CType(e.Item.FindControl("lstSimNao1"), System.Web.UI.WebControls.DropDownList).SelectedItem.Value, SqlDbType.Char)
        RotinasDll.AddValue("@Alteracao", CType(e.Item.FindControl("lstSimNao2"), System.Web.UI.WebControls.DropDownList).SelectedItem.Value, SqlDbType.Char)
        RotinasDll.AddValue("@Consulta", CType(e.Item.FindControl("lstSimNao3"), System.Web.UI.WebControls.DropDownList).SelectedItem.Value, SqlDbType.Char)
        RotinasDll.AddValue("@Exclusao", CType(e.Item.FindControl("lstSimNao4"), System.Web.UI.WebControls.DropDownList).SelectedItem.Value, SqlDbType.Char)
        RotinasDll.AddValue("@Tela", CType(e.Item.FindControl("lstSimNao5"), System.Web.UI.WebControls.DropDownList).SelectedItem.Value, SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            ' This reader is set as DataSource but never bound; the CarregaDbgrid call at the end
            ' replaces it with fresh data.
            dgConsulta.DataSource = RotinasDll.Comando.ExecuteReader()

        Catch Excecao As Exception
            ClientScripts.ClientAlert(Excecao.Message())
        End Try
        RotinasDll.Comando.Connection.Close()
        ' Edit mode is cleared before the reload, so the saved row comes back read-only.
        dgConsulta.EditItemIndex = -1
        Habilitalist(True)
        CarregaDbgrid()
    End Sub

#End Region

#Region "Marcar Check Boxes "

    Public Sub chkSetNegarPermissoes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

    Public Sub atualizacheckedNegar(ByVal obj As Object, ByVal e As EventArgs)

        ' Ticking or unticking Negar always switches the page to alteration mode.
        edtFlagIncAtu.Value = "A"

        ' When checked, all five flags become "F" and the other two check boxes are locked so that
        ' the choices cannot conflict. When unchecked, the flags return to blank and the other two
        ' are unlocked.
        If chkNegarPermissoes.Checked = True Then

            'Seleciona 'F' para negar todas as dropdown lists (F), e disabilita Chk Permitir
            webforms.SelectListValue(lstinc, "F", "value")
            webforms.SelectListValue(lstalt, "F", "value")
            webforms.SelectListValue(lstcon, "F", "value")
            webforms.SelectListValue(lstexc, "F", "value")
            webforms.SelectListValue(lsttela, "F", "value")
            chkPermitirTodas.Enabled = False
            chkIncluirTelas.Enabled = False

        Else

            'Habilita Check Permitir 
            chkPermitirTodas.Enabled = True
            chkIncluirTelas.Enabled = True

            'Cleaa DropDown Lists
            webforms.SelectListValue(lstinc, " ", "value")
            webforms.SelectListValue(lstalt, " ", "value")
            webforms.SelectListValue(lstcon, " ", "value")
            webforms.SelectListValue(lstexc, " ", "value")
            webforms.SelectListValue(lsttela, " ", "value")

        End If

        'Desabilita Dropdowns para Não editar
        lstinc.Enabled = False
        lstalt.Enabled = False
        lstcon.Enabled = False
        lstexc.Enabled = False
        lsttela.Enabled = False

    End Sub

    Public Sub atualizacheckedPermitir(ByVal obj As Object, ByVal e As EventArgs)

        edtFlagIncAtu.Value = "A"

        ' The same pattern as atualizacheckedNegar, but it fills "T" and locks Negar and Incluir
        ' Telas instead.
        If chkPermitirTodas.Checked = True Then

            'Seleciona 'T' para permitir todas as dropdown lists (T), e disabilita Chk Negar
            webforms.SelectListValue(lstinc, "T", "value")
            webforms.SelectListValue(lstalt, "T", "value")
            webforms.SelectListValue(lstcon, "T", "value")
            webforms.SelectListValue(lstexc, "T", "value")
            webforms.SelectListValue(lsttela, "T", "value")
            chkNegarPermissoes.Enabled = False
            chkIncluirTelas.Enabled = False

        Else
            'Habilita Check Negar 
            chkNegarPermissoes.Enabled = True
            chkIncluirTelas.Enabled = True

            'Cleaa DropDown Lists
            webforms.SelectListValue(lstinc, " ", "value")
            webforms.SelectListValue(lstalt, " ", "value")
            webforms.SelectListValue(lstcon, " ", "value")
            webforms.SelectListValue(lstexc, " ", "value")
            webforms.SelectListValue(lsttela, " ", "value")
        End If


        lstinc.Enabled = False
        lstalt.Enabled = False
        lstcon.Enabled = False
        lstexc.Enabled = False
        lsttela.Enabled = False

    End Sub

    Public Sub atualizacheckedIncluir(ByVal obj As Object, ByVal e As EventArgs)

        edtFlagIncAtu.Value = "I"

        ' Sets include mode and fills all five flags with "F"; it also unticks Negar and Permitir,
        ' so only this check box stays active. Unticking it clears the flags but leaves the mode
        ' at "I".
        If chkIncluirTelas.Checked = True Then

            'Seleciona 'F' para negar todas as dropdown lists (F), e disabilita Chk Negar e Chk Permitir
            webforms.SelectListValue(lstinc, "F", "value")
            webforms.SelectListValue(lstalt, "F", "value")
            webforms.SelectListValue(lstcon, "F", "value")
            webforms.SelectListValue(lstexc, "F", "value")
            webforms.SelectListValue(lsttela, "F", "value")
            chkNegarPermissoes.Enabled = False
            chkNegarPermissoes.Checked = False
            chkPermitirTodas.Enabled = False
            chkPermitirTodas.Checked = False

        Else
            'Habilita Check Negar 
            chkNegarPermissoes.Enabled = True

            'Cleaa DropDown Lists
            webforms.SelectListValue(lstinc, " ", "value")
            webforms.SelectListValue(lstalt, " ", "value")
            webforms.SelectListValue(lstcon, " ", "value")
            webforms.SelectListValue(lstexc, " ", "value")
            webforms.SelectListValue(lsttela, " ", "value")
            chkPermitirTodas.Enabled = True

        End If

        ' The dropdowns are locked in both branches, as in the other check-box handlers.
        lstinc.Enabled = False
        lstalt.Enabled = False
        lstcon.Enabled = False
        lstexc.Enabled = False
        lsttela.Enabled = False

    End Sub

#End Region


#Region "Enable e Disable List"

    '---------------------------------------------------------------------------
    '---------------- Rotina Habilita List -------------------------------------
    '---------------------------------------------------------------------------


    Public Sub Habilitalist(ByVal valor)

    End Sub

#End Region
    '----------------------------------- Fechando Modulo ----------------------------------------------------


    'Pega os valores do Combobox para construir o Datagrid
    Private Sub lstperfil_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstperfil.SelectedIndexChanged
        ' Changing the profile reloads the grid for the new profile and the current module.
        CarregaDbgrid()

    End Sub

    Private Sub lstmodulo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstmodulo.SelectedIndexChanged
        ' Changing the module reloads the grid for the current profile and the new module.
        CarregaDbgrid()

    End Sub

End Class
