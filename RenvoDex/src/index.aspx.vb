Imports System.Web.UI.MobileControls
Imports System.Data.SqlClient
Imports System

''' <summary>
''' Single mobile page whose forms are switched in place by setting ActiveForm. Login checks the
''' typed credentials through a stored procedure and, on success, shows the main menu. From the menu
''' the user opens either the account grid or the yearly balance-sheet search, whose search fills a
''' second grid. Every query uses the one shared connection field, which each handler opens inside
''' Try and closes in Finally, and the back buttons all return to the main menu.
''' </summary>
Public Class index
    Inherits System.Web.UI.MobileControls.MobilePage
    ''' <summary>
    ''' Connection string comes from the "banco" app setting; the field is shared by all three
    ''' queries on the page.
    ''' </summary>
    Dim conn As New SqlConnection(System.Configuration.ConfigurationSettings.AppSettings("banco"))


#Region " Código gerado pelo Web Form Designer "

    'O Designer de Web Forms requer essa chamada.
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o Designer de Web Forms requer esse método de chamada
        'Não o modifique com o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub cmdLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLogin.Click
        'Aqui verifica se é um usuário e senha válido
        Dim vLogin, vSenha As String
        Dim sql As String
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader

        vLogin = edtLogin.Text
        vSenha = edtSenha.Text
        ' If either field is empty the handler stops here and never reaches the database.
        If vLogin = "" Or vSenha = "" Then
            lblErro1.Text = "Digite seu Login e Senha para ter acesso!!!"
        Else

            sql = "stpWebLogin @login, @senha"
            cmd = New SqlCommand(sql, conn)
            ' Only trailing spaces are trimmed, so "ana  " and "ana" are sent as the same login,
            ' while leading spaces are kept.
            cmd.Parameters.Add("@login", SqlDbType.VarChar).Value = RTrim(vLogin)
            cmd.Parameters.Add("@senha", SqlDbType.VarChar).Value = RTrim(vSenha)
            Try
                conn.Open()
                dr = cmd.ExecuteReader
                ' Login fails when the procedure returns no row or its Autentica column is "N";
                ' any other value lets the user in. OrElse keeps Autentica from being read when
                ' there is no row.
                If Not (dr.Read()) OrElse dr("Autentica") = "N" Then
                    lblErro1.Text = "Dados Incorretos !!"
                Else
                    ActiveForm = frmMenuPrincipal
                    ' The login is shown as typed but upper-cased, so "ana" becomes ":: ANA".
                    lblNome.Text = ":: " & UCase(vLogin)
                End If
                dr.Close()
            Finally
                conn.Close()
            End Try
        End If
    End Sub


    Private Sub lstMenuPrincipal_ItemCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ListCommandEventArgs) Handles lstMenuPrincipal.ItemCommand
        Dim vIndice As String
        vIndice = e.ListItem.Value

        ' Item value "0" loads the accounts and shows the balance form, "1" shows the report menu,
        ' and any other value leaves the current form.
        If vIndice = "0" Then
            PopularContas()    'popula o dataGrid
            ActiveForm = frmMenuSaldo
        ElseIf vIndice = "1" Then
            'abre menu de relatório
            ActiveForm = frmBalanceteMenu
        End If

    End Sub

    Public Sub PopularContas()
        Dim stpcontas As String
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader

        stpcontas = "StpmobileContabanco"
        cmd = New SqlCommand(stpcontas, conn)

        Try
            conn.Open()
            ' ExecuteNonQuery runs the procedure once and ExecuteReader runs it again; only the
            ' reader's rows are bound.
            cmd.ExecuteNonQuery()
            dr = cmd.ExecuteReader
            ' With no rows the grid is not rebound and keeps whatever it showed before.
            If dr.HasRows Then
                dgContas.DataSource = dr
                dgContas.DataBind()
            End If
            dr.Close()
        Finally
            conn.Close()
        End Try
    End Sub

    Private Sub btnvoltarprincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvoltarprincipal.Click
        ActiveForm = frmMenuPrincipal
    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        ActiveForm = frmMenuPrincipal
    End Sub

    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
        ActiveForm = frmMenuPrincipal
    End Sub

    ''' <summary>
    ''' Switches to the report form before querying, so that form appears even when nothing is
    ''' found. Year and account are passed as typed, and the grid is filled the same way as in
    ''' PopularContas.
    ''' </summary>
    Private Sub btnpesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpesquisar.Click
        'exibe as informações do balancete
        ActiveForm = frmrelbalancete
        Dim stprelbalancete As String
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader
        stprelbalancete = "StpWebRelBalanceteAnual @ano , @conta"
        cmd = New SqlCommand(stprelbalancete, conn)
        cmd.Parameters.Add("@ano", SqlDbType.VarChar).Value = edtano.Text
        cmd.Parameters.Add("@conta", SqlDbType.VarChar).Value = edtconta.Text

        Try
            conn.Open()
            cmd.ExecuteNonQuery()
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dgbalancete.DataSource = dr
                dgbalancete.DataBind()
            End If
            dr.Close()
        Finally
            conn.Close()
        End Try
    End Sub
End Class
