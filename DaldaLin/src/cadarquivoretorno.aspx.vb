Imports AjaxPro.Utility
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpUtility
Imports Microsoft.VisualBasic
''' <summary>
''' These button fields get a control only if the markup has controls with the same IDs; if not,
''' they stay Nothing and the Enabled assignments below fail.
''' </summary>
Public Class CadArquivoRetorno
    Inherits System.Web.UI.Page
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


#Region " Código gerado pelo Web Form Designer "

    'Chamada exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label

    'OBSERVAÇÃO: a declaração do procedimento a seguir é exigida pelo Web Form Designer
    'Não é possível modificá-lo usando o editor de código.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O método a seguir é exigido pelo Web Form Designer
        'Não o modifique usando o editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Function ConvertFlag(ByVal flag) As Object
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Each button reads one character of the permission string. btnPesquisar follows position 7,
    ''' not 6. For "TFFFFFF", Incluir is on and Pesquisar is off. Mid returns "" past the end of a
    ''' short string, which ConvertFlag turns into True.
    ''' </summary>
    Function botoesCadastro()
        '1 - Liberado para inclusão (I)
        '2 - Liberado para alteração (A)
        '3 - Liberado para exclusão (E)
        '4 - Liberado para salvar (inclusão ou alteração) (S)
        '5 - Liberado para cancelar (inclusão,alteração ou exclusão) (C)
        '6 - Liberado para pesquisar (P)
        '7 - Liberado para imprimir (T)
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))
    End Function
    ''' <summary>
    ''' Disables every button regardless of permission.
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
    ''' Disables every button, exactly as BotoesErro does.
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
    ''' Uses positions 1, 2, 3 and 7. Save and cancel stay off while a record is only being shown.
    ''' </summary>
    Function BotoesMostrar()
        '1 - Liberado para inclusão (I)
        '2 - Liberado para alteração (A)
        '3 - Liberado para exclusão (E)
        '4 - Liberado para salvar (inclusão ou alteração) (S)
        '5 - Liberado para cancelar (inclusão,alteração ou exclusão) (C)
        '6 - Liberado para pesquisar (P)
        '7 - Liberado para imprimir (T)
        btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 7, 1))
    End Function
    ''' <summary>
    ''' Only positions 4 and 5 count here, so during an edit the user can only save or cancel.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Response.Redirect ends the current request, so nothing after it in a handler would run.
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
    Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub
    Sub MenuSecundario_Cadastro()
    End Sub
    Sub MenuSecundario_Liberado()
    End Sub
    ''' <summary>
    ''' "I" in edtflagincatu marks insert mode; "A" marks alteration mode.
    ''' </summary>
    Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        MenuSecundario_Cadastro()
        botoesSalvar()
    End Sub
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        MenuSecundario_Cadastro()
    End Sub
    ''' <summary>
    ''' Clears the mode flag, returns the buttons to the idle state and locks the fields.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Sub
    ''' <summary>
    ''' A Validacao.Result of -1 leaves the form and menu untouched.
    ''' </summary>
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        If Validacao.Result <> -1 Then
            webforms.EnabledFields(Me)
            MenuSecundario_Liberado()
        End If
    End Sub
    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Clears the mode flag and locks the fields, as btnExcluirClick does.
    ''' </summary>
    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Sub

End Class
