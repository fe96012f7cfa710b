''' <summary>
''' Code-behind for a fixed-expense registration web form that switches its six action buttons
''' between idle, show and save states. Each state routine reads single-character flags from a
''' string supplied by menu and turns them into Enabled values through ConvertFlag: position 1 is
''' include, 2 alter, 3 delete, 4 save, 5 cancel and 7 search. Include and alter move the form into
''' the save state and record the mode as "I" or "A" in edtflagincatu. Delete and cancel return the
''' buttons to the idle state and call webforms.DisableFields. A save whose validation result is not
''' -1 calls webforms.EnabledFields instead.
''' </summary>
Public Class CadDespesaFixa
    Inherits System.Web.UI.Page

#Region " Código gerado pelo Web Form Designer "

    'Esta chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O código a seguir é exigido pelo Web Form Designer e não pode ser modificado usando o editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' These helpers are created anew with each page instance, and ASP.NET builds a new instance
    ''' per request, so nothing stored in them survives between postbacks.
    ''' </summary>
    Public webforms As New webforms
 
    Public RotinasDll As New Rotinas
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New DaldaLin.validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Holds the edit mode across postbacks: "I" after include, "A" after alter and empty after
    ''' delete. Cancel leaves it unchanged.
    ''' </summary>
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblPlcCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents edtPlcAno As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtPlcValor As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtPlcMesInicio As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtPlcDiaVencimento As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtPlcMesFim As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' These buttons are declared without WithEvents, so no Handles clause in this class can bind
    ''' their clicks.
    ''' </summary>
    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button
    Protected WithEvents lblqualquercisa As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList2 As System.Web.UI.WebControls.DropDownList

#Region "generico"
    ''' <summary>
    ''' Sets no initial button state, so the state routines run only from the click handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Only "F" or "f" gives False. Any other value gives True, including the empty string Mid
    ''' returns when the position is past the end of the flag string. For example, with "TFFTTFT",
    ''' position 2 gives "F", which is False, and position 7 gives "T", which is True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            ConvertFlag = False
        Else
            ConvertFlag = True
        End If
    End Function
    ''' <summary>
    ''' Idle state: only include (position 1) and search (position 7) of GetBotoesCadastro can be
    ''' enabled.
    ''' </summary>
    Function botoesCadastro()
        Me.btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function
    ''' <summary>
    ''' Disables all six buttons without consulting menu.
    ''' </summary>
    Function BotoesErro()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Disables all six buttons, the same as BotoesErro, and reads no flags.
    ''' </summary>
    Function BotoesAlterar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Show state: include, alter and delete use positions 1 to 3 of GetBotoesMostrar and search
    ''' uses position 7. Save and cancel stay off.
    ''' </summary>
    Function BotoesMostrar()
        Me.btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        Me.btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        Me.btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 7, 1))
    End Function
    ''' <summary>
    ''' Save state: only save (position 4) and cancel (position 5) of GetBotoesSalvar can be
    ''' enabled, so every other action stays blocked until one of them is used.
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
    ''' Response.Redirect ends the current response by default. The trailing "?" sends an empty
    ''' query string.
    ''' </summary>
    Public Sub gotoAcesso(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacesso.aspx?")
    End Sub
    Public Sub gotoPerfil(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacessoperfil.aspx?")
    End Sub
    Public Sub gotoUsuario(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacessousuario.aspx?")
    End Sub
    Public Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub

    Sub MenuSecundario_Cadastro()
    End Sub
    Sub MenuSecundario_Liberado()
    End Sub

#End Region

#Region "Botôes"
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' MenuSecundario_Cadastro is empty, so calling it before or after botoesSalvar makes no
        ' difference.
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        MenuSecundario_Cadastro()
        botoesSalvar()
    End Sub
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        MenuSecundario_Cadastro()
    End Sub
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' Only the mode flag and the button state change here. No record is touched in this
        ' handler.
        edtflagincatu.Text = ""

        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Sub
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' Any result other than -1 re-enables the fields and releases the menu. On -1 nothing
        ' changes, and the buttons stay as botoesSalvar left them, because this handler never
        ' resets them.
        If Validacao.Result <> -1 Then
            webforms.EnabledFields(Me)
            MenuSecundario_Liberado()
        End If
    End Sub
    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Returns the buttons to the idle state and locks the fields but does not reset edtflagincatu.
    ''' </summary>
    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Sub
#End Region

End Class
