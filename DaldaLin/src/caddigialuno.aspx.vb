' Code-behind for an ASP.NET page that switches its action and navigation buttons on and off
' according to the page's current mode. Each Botoes routine reads one character per button from a
' flag string supplied by menu and turns it into an Enabled value through ConvertFlag. Click
' handlers write a mode letter into edtflagincatu, pick a button layout and lock or release the
' secondary menu. The goto handlers redirect to sibling pages, passing the LBLALUCODIGO text as
' alucodigo.
Imports System.Web.UI.WebControls

Public class cadAlunoDigitalizacao
     inherits System.Web.UI.Page

     public webforms as new webforms()
    public RotinasDll As New rotinas
    public dr as SqlClient.sqlDataReader
    Public alertas As New alerta
    public ClientScripts as new ClientScripts()
    Public menu As New menu
    Public Validacao As New validate
     Public util As New Utilitario
    public  xmlfile as new xmlfile()

    ''' <summary>
    ''' These button fields have no initializer, so they stay Nothing until the page binds them to
    ''' its controls, and every routine below that sets Enabled depends on that binding.
    ''' </summary>
    public btnPesquisar as button
    public btnIncluir as button
    public btnExcluir as button
    public btnAlterar as button
    public btnSalvar as button
    public btnCancelar as button
    public btnPagamento as button
    public btnEndereco as button
    public btnMatricula as button
    public btnAluno as button

#Region " Código gerado pelo Web Form Designer "

    'OBSERVAÇÃO: a seguinte declaração de espaço reservado é requerida pelo Web Form Designer.
    'Não a modifique ou a elimine.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o método a seguir é exigido pelo Web Form Designer
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Only "F" or "f" gives False, because UCase is applied first. Any other value, for example
    ''' "T", gives True.
    ''' </summary>
    Public Function ConvertFlag(ByVal flag)
        If Ucase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Mid is 1-based. If GetBotoesCadastro returned "TFFFFFT", position 1 "T" enables Incluir and
    ''' position 7 "T" enables Pesquisar. Positions 2 to 6 are not read here.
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
    ''' Disables all six action buttons and leaves the secondary menu buttons as they are.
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


    ''' <summary>
    ''' Reads positions 1, 2, 3 and 7 of GetBotoesMostrar, while Salvar and Cancelar are always
    ''' disabled in this layout.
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
    ''' Only positions 4 and 5 of GetBotoesSalvar are read, so at most Salvar and Cancelar end up
    ''' enabled.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        btnPesquisar.Enabled = False
    End Function

    Sub gotoAluno(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadAluno.aspx?")
    End Sub

    Sub gotoEndereco(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The label text is appended directly to the query string as alucodigo.
        Response.Redirect("cadEnderecoAluno.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Sub gotoMatricula(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadalututurma.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Sub gotoPagamentAluno(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("cadrecboleto.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Sub gotoDigitalizar(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Redirects back to this same page with the current alucodigo.
        Response.Redirect("caddigialuno.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)

    End Sub

    Sub MenuSecundario_Cadastro()
        btnAluno.Enabled = False
        btnEndereco.Enabled = False
        btnMatricula.Enabled = False
        btnPagamento.Enabled = False
    End Sub

    Sub MenuSecundario_Liberado()
        btnAluno.Enabled = True
        btnEndereco.Enabled = True
        btnMatricula.Enabled = True
        btnPagamento.Enabled = True
    End Sub

    Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Sets the mode flag to "I" and locks the secondary menu until Excluir, Cancelar or a
        ' passing Salvar releases it.
        edtflagincatu.text = "I"
        MenuSecundario_Cadastro()
        botoesSalvar()
    End Sub

    Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        edtflagincatu.text = "A"
        botoesSalvar()
        MenuSecundario_Cadastro()
    End Sub

    Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Clears the mode flag, restores the cadastro layout and disables the form fields.
        edtflagincatu.text = ""
        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()
    End Sub

    Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' A Validacao.Result of -1 leaves the fields and menu untouched, while any other value
        ' re-enables both.
        If Validacao.Result <> -1 Then
            webforms.EnabledFields(Me)
            MenuSecundario_Liberado()
        End If
    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)

    End Sub

    Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Returns to the cadastro layout and re-enables the fields, but leaves edtflagincatu
        ' unchanged.
        botoesCadastro()
        webforms.EnabledFields(Me)
        MenuSecundario_Liberado()
    End Sub
    Sub RetornaCliente(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

    End Sub
End Class
