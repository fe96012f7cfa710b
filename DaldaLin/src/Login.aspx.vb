Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Data.SqlClient
Imports DaldaLin.Rotinas
Imports DaldaLin.validadores
Imports DaldaLin.ClientScripts
''' <summary>
''' Signs a user in from a user name and password form. The button click runs VerificaLogin, which
''' first requires both fields through ValidaCampos, then calls the stpWebLogon stored procedure
''' with the entered values. If a row comes back, its PerDescricao value goes to CriarTicket, which
''' writes an encrypted forms-authentication cookie and redirects to principal.aspx. Otherwise a
''' status message is shown. Database work goes through the shared Rotinasdll object, whose Comando
''' connection is opened and closed around each query.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page
    Public Utilitario As New Utilitario
    Public util As New Utilitario
    ''' <summary>
    ''' VerificaLogin and gerarLog both prepare a command on this instance, add parameters with
    ''' AddValue, then run its Comando.
    ''' </summary>
    Public Rotinasdll As New Rotinas
    Public ClientScripts As New ClientScripts
    Public Validacao As New validate


#Region " Código gerado pelo Web Form Designer "

    'Esta chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents lbltitulo As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents edtusuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSenha As System.Web.UI.WebControls.Label
    Protected WithEvents edtsenha As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnEntrar As System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o método requerido por ASP.NET Web Form Designer
        'Não o altere usando o editor de códigos.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzir aqui o código do usuário para inicializar a página
    End Sub
    Private Sub btnEntrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEntrar.Click
        VerificaLogin()
    End Sub
    ''' <summary>
    ''' The ticket name joins user and profile with "&amp;&amp;", so user ANA with profile Admin
    ''' gives "ANA&amp;&amp;Admin". The ticket is not persistent and expires 30 minutes after it is
    ''' issued.
    ''' </summary>
    Public Function CriarTicket(ByVal Perfil As String)
        Dim cookiestr As String
        Dim ticket As FormsAuthenticationTicket
        ' Apostrophes become spaces, as in VerificaLogin, so the ticket name matches the login
        ' value sent to the procedure.
        Dim usuario As String = Replace(edtusuario.Text, "'", " ")
        Dim persistente As Boolean = False
        Dim senha As String = Replace(edtsenha.Text, "'", " ")

        ' the second part of the name is left empty: the password is not kept in the ticket (cookie)
        ticket = New FormsAuthenticationTicket(1, usuario & "&&" & Perfil, Date.Now, Date.Now.AddMinutes(30), persistente, "", FormsAuthentication.FormsCookiePath)

        cookiestr = FormsAuthentication.Encrypt(ticket)

        ' The cookie carries the encrypted ticket under the configured forms cookie name.
        Response.Cookies.Add(New HttpCookie(FormsAuthentication.FormsCookieName, cookiestr))

        Response.Redirect("principal.aspx")
    End Function
    Public Sub VerificaLogin()
        Dim Perfil As String
        Dim usuarioLogin As String = edtusuario.Text
        Dim senha As String = edtsenha.Text


        ValidaCampos()

        ' A Result of -1 means a required field was empty, so the database is never called.
        If Validacao.Result = -1 Then
            ClientScripts.ClientAlert("Preencha o campo Usuário e o campo Senha ! ")
            Exit Sub
        End If

        Rotinasdll.ExecSql("Banco", "stpWebLogon", "StoredProcedure")

        Rotinasdll.AddValue("@usulogin", Replace(usuarioLogin, "'", " "), SqlDbType.Char)
        Rotinasdll.AddValue("@ususenha", Replace(senha, "'", " "), SqlDbType.Char)
        Try
            Rotinasdll.Comando.Connection.Open()
            Dim reader As SqlDataReader
            reader = Rotinasdll.Comando.ExecuteReader()
            ' A returned row is taken as a match for the user name and password.
            If reader.Read Then
                ' The Linguagem query-string value is kept in session before CriarTicket redirects
                ' away.
                Session("Linguagem") = Request.QueryString("Linguagem")
                Perfil = reader("PerDescricao")
                ' The connection is closed here because CriarTicket redirects and control may not
                ' reach the close after the Try.
                Rotinasdll.Comando.Connection.Close()
                CriarTicket(Perfil)
            Else
                lblstatus.Text = ">>> NOME DO USUÁRIO OU SENHA INCORRETO(S)! <<<"
            End If

        Catch ex As Exception
            ClientScripts.ClientAlert(ex.Message)
        End Try
        ' This runs after a failed match or a caught error.
        Rotinasdll.Comando.Connection.Close()

    End Sub
    ''' <summary>
    ''' Both fields are checked with the "nulo" rule and share one message. The last call passes
    ''' "FINALIZA". VerificaLogin reads the outcome from Validacao.Result.
    ''' </summary>
    Public Sub ValidaCampos()
        Dim mensagem = "Favor informar os campos : <br>"
        Validacao.allvalidator(edtusuario.Text, "nulo", "Usuário ", "", mensagem)
        Validacao.allvalidator(edtsenha.Text, "nulo", "Senha ", "FINALIZA", mensagem)

    End Sub
    Public Sub gerarLog()
        Dim usuario, senha As String
        usuario = edtusuario.Text
        senha = edtsenha.Text
        ' The user name and password are trimmed and upper-cased for ExecSql_login.
        Rotinasdll.ExecSql_login(UCase(LTrim(RTrim(edtusuario.Text))), UCase(LTrim(RTrim(edtsenha.Text))), "stpWebLogon", "StoredProcedure")

        ' @Usuario gets the untrimmed text, and @DataHora gets the current time.
        Rotinasdll.AddValue("@Usuario", edtusuario.Text, SqlDbType.Char)
        Rotinasdll.AddValue("@DataHora", Date.Now(), SqlDbType.DateTime)
        Try
            Rotinasdll.Comando.Connection.Open()
            Dim reader As SqlDataReader
            reader = Rotinasdll.Comando.ExecuteReader()

        Catch ex As Exception
            ' Errors are shown in the status label, not as a client alert.
            lblstatus.Text = ex.Message
        End Try
        Rotinasdll.Comando.Connection.Close()


    End Sub
End Class
