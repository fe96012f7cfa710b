' Code-behind for a web form that switches six action buttons between modes. Button helpers read
' one-character flags from strings that menu returns, and ConvertFlag turns each character into an
' Enabled value. The click handlers store the pending operation in edtflagincatu, change the
' button mode, and enable or disable the form fields through webforms. Insert and alter lead to
' save mode. Cancel and delete return to register mode.
Imports System.Web.UI.WebControls

Public Class CadTipoConta
    Inherits System.Web.UI.Page
#Region " Código gerado pelo Web Form Designer "

    'Chamada exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox

    'OBSERVAÇÃO: o procedimento que segue é exigido pelo Web Form Designer
    'Pode ser modificado usando o Web Form Designer.  
    'Não o modifique usando o editor de códigos.
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTicCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents edtTicDescricao As System.Web.UI.WebControls.TextBox

    'OBSERVAÇÃO: a declaração de espaço reservado a seguir é exigida pelo Web Form Designer.
    'Não exclua nem mova.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer essa chamada de método
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ' Constantes do Sistema
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Coloque aqui o código do usuário para inicializar a página
    End Sub

    ''' <summary>
    ''' Only "F", in either case, yields False; any other character yields True. So an unexpected or
    ''' absent flag, such as Mid past the end of a short string, leaves the button enabled.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            Return (False)
        Else
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Register mode uses only positions 1 and 7 of the flag string: insert and search. For
    ''' "TFFFFFF", insert is on and search is off, since position 7 is "F".
    ''' </summary>
    Function botoesCadastro()
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro(), 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro(), 7, 1))
    End Function

    ''' <summary>
    ''' Disables every button.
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
    ''' Sets the same states as BotoesErro: all six buttons disabled.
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
    ''' Display mode reads positions 1, 2, 3 and 7 for insert, alter, delete and search, calling
    ''' GetBotoesMostrar once per button. Save and cancel stay off.
    ''' </summary>
    Function BotoesMostrar()

        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 1, 1))
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 2, 1))
        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 3, 1))
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar(), 7, 1))
    End Function

    ''' <summary>
    ''' Save mode reads positions 4 and 5 for save and cancel. All other buttons are forced off, so
    ''' the user can only save or cancel.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar(), 5, 1))
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' These handlers redirect to other pages, which ends the current response.
    ''' </summary>
    Sub gotoAcesso(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacesso.aspx?")
    End Sub

    Sub gotoPerfil(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacessoperfil.aspx?")
    End Sub

    Sub gotoUsuario(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("cadacessousuario.aspx?")
    End Sub

    Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)
    End Sub

    Sub MenuSecundario_Cadastro()

    End Sub

    Sub MenuSecundario_Liberado()


    End Sub

    Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        ' "I" marks an insert as the pending operation.
        edtflagincatu.Text = "I" 'Incluir no bd
        MenuSecundario_Cadastro()
        botoesSalvar()
    End Sub

    Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        ' "A" marks the pending operation as an alteration of an existing record.
        edtflagincatu.Text = "A" 'Alterar instrução existente no bd
        botoesSalvar()
        MenuSecundario_Cadastro()

    End Sub

    Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        ' Clearing the flag leaves no pending insert or alteration.
        edtflagincatu.Text = ""  'Exclui instrução existente no bd
        botoesCadastro()
        ' Fields are disabled here, whereas cancel and save re-enable them.
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Sub

    Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' A validation result of -1 stops the save before the fields are re-enabled, so the form
        ' stays in its current state.
        If Validacao.Result = -1 Then Exit Sub
        webforms.EnabledFields(Me)
        MenuSecundario_Liberado()

    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)

    End Sub

    Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        ' Cancel returns the buttons to register mode and re-enables the fields.
        botoesCadastro()
        webforms.EnabledFields(Me)
        MenuSecundario_Liberado()
    End Sub

End Class
