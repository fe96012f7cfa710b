Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class CadTipoEndereco
    Inherits System.Web.UI.Page

    Public webforms As webforms = New webforms
    ''' <summary>
    ''' Each database routine calls ExecSql first and then AddValue, and works with the resulting
    ''' Comando, so the calls must keep that order.
    ''' </summary>
    Public RotinasDll As Rotinas = New Rotinas
    ''' <summary>
    ''' Reader field reused by GravaRegistro, CarregaDbgrid and MOSTRADADOS; each assignment
    ''' replaces the previous reader.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As Alerta = New Alerta
    Public ClientScripts As ClientScripts = New ClientScripts
    Public menu As menu = New menu
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile


#Region " Código gerado pelo Web Form Designer "

    'Essa chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    ' NOTA: o código que segue é exigido pelo Web Form Designer
    'Ele pode ser modificado usando o Web Form Designer.
    'Não o modifique usando o editor de códigos.
    Private designerPlaceholderDeclaration As System.Object

#End Region


    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Key of the shown record; a blank or 0 value means no record is selected.
    ''' </summary>
    Protected WithEvents lblTenCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents edtTenDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o Web Form Designer exige essa chamada de método
        'Não a modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the first request loads the grid and sets the initial state; postbacks keep what
        ' the controls already hold.
        If Not (IsPostBack) Then
            CarregaDbgrid()
            ' Runs after CarregaDbgrid, so on the first request this button state replaces the
            ' all-disabled state CarregaDbgrid sets when loading fails.
            botoesCadastro()
            DESABILITACAMPOS()
        End If
    End Sub


    ''' <summary>
    ''' Maps F or f to False and any other value, including an empty one, to True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
      If UCase(flag) = "F" Then
        Return False
      Else
        Return True
      End If
    End Function

    ''' <summary>
    ''' Idle state: only Incluir can be pressed.
    ''' </summary>
    Function botoesCadastro()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Disables all six buttons, the same state BotoesErro sets.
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
    ''' A record is shown: it can be edited or deleted, or a new one started.
    ''' </summary>
    Function BotoesMostrar()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = True
        btnExcluir.Enabled = True
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function


    ''' <summary>
    ''' Editing state: only Salvar and Cancelar are available until the edit ends.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = True
        btnCancelar.Enabled = True
        btnPesquisar.Enabled = False
    End Function


    Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)

    End Sub

    Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.text = ""
        edtflagincatu.text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        ' LimpaTela blanks lblTenCodigo, so the insert is saved with no existing key and the new
        ' key comes back from the procedure.
        LimpaTela()
    End Sub

    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.text = ""
        ' lblTenCodigo is left as loaded by RetornacLIENTE, so the save updates that record.
        edtflagincatu.text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.text = ""
        edtflagincatu.text = ""
        ' Buttons return to the idle state before the delete runs, whatever its outcome.
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
        End If
        DESABILITACAMPOS()
    End Sub

    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' validacampos stores its outcome in Validacao.Result; -1 stops the save and leaves the
        ' form in the editing state.
        validacampos()
        If (Not Validacao.Result = -1) Then
            ' The grid is refreshed and the form reset only when the procedure returned a row.
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
            End If
        End If
    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)

    End Sub

    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' Returns True only when the procedure returns at least one row; no row or an exception leaves
    ''' the default False. On an insert, the first row's Codigo column becomes the new key in
    ''' lblTenCodigo.
    ''' </summary>
    Function GravaRegistro() As Boolean
        RotinasDll.ExecSql("BANCO", "stpWebGravaTipoEndereco", "StoredProcedure")
        ' The trimmed key goes through Validacao.nulo with 0 as the fallback, which covers the
        ' blank key an insert has after LimpaTela.
        RotinasDll.AddValue("@TenCodigo", Validacao.nulo(rtrim(lblTenCodigo.text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@TenDescricao", Validacao.nulo(edtTenDescricao.text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.text, ""), SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.open
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.read then
              If rtrim(edtflagincatu.text) = "I" then
                lblTenCodigo.text = dr("Codigo")
                Me.ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
              Else
                Me.ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
              End If
              GravaRegistro = True
            Else
              Me.ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            Me.ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        RotinasDll.Comando.Connection.Close
    End Function

    Function ExcluiRegistro() As Boolean
        ' LimpaTela leaves a single space, which RTrim turns into empty, so a cleared screen fails
        ' this guard; the 0 test compares the untrimmed text.
        If (Not rtrim(lblTenCodigo.Text) = "" And Not lblTenCodigo.Text = "0") Then
            RotinasDll.ExecSql("banco", "stpWebExcluiTipoEndereco", "StoredProcedure")
            ' The label text is passed unchanged to an Int parameter.
            RotinasDll.AddValue("@TenCodigo", lblTenCodigo.Text, SqlDbType.Int)
            Try
              RotinasDll.Comando.Connection.Open
                ' An exception from the procedure goes to the Catch, so True means the command ran
                ' without error.
                RotinasDll.Comando.ExecuteReader()
                Me.ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                Me.ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' The record is reloaded after a failed delete, and btnExcluirClick then leaves it
                ' on screen.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close
        Else
            Me.ClientScripts.ClientAlert("Banco não selecionado!")
        End If
    End Function

    Sub CarregaDbgrid()
      ' A hidden grid is neither queried nor bound.
      If DgPesquisa.Visible Then
        ' No @TenCodigo is added here, unlike MOSTRADADOS, which runs the same procedure with one.
        RotinasDll.ExecSql("banco", "StpWebMostraTipoEnderecoDataGrid", "StoredProcedure")
        Try
            RotinasDll.Comando.Connection.Open
            dr = RotinasDll.Comando.ExecuteReader()
            ' The grid reads the open reader during DataBind, so the connection must stay open
            ' until binding ends.
            DgPesquisa.DataSource = dr
            DgPesquisa.DataBind()
        Catch ex As Exception
            Me.ClientScripts.ClientAlert(ex.Message)
            BotoesErro()
        End Try
        ' The connection is closed only when Open succeeded, after DataBind has already read the reader.
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
      End If
    End Sub

    ''' <summary>
    ''' Handles a command from a grid row, whose first cell holds the key.
    ''' </summary>
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.text = ""
        ' Appending a space before RTrim keeps the result a string even when the cell text is
        ' Nothing, then removes trailing blanks.
        lblTenCodigo.text = rtrim(e.item.cells(0).Text + " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    Sub MOSTRADADOS()
        ' Same guard as ExcluiRegistro, but here both tests use the trimmed text.
        If (Not rtrim(lblTenCodigo.Text) = "" And Not rtrim(lblTenCodigo.text) = "0") Then
            RotinasDll.ExecSql("banco", "StpWebMostraTipoEnderecoDataGrid", "StoredProcedure")
            RotinasDll.AddValue("@TenCodigo", lblTenCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.read Then
                    ' Only the first row's TenDescricao is read; the appended space and RTrim give
                    ' a string with trailing blanks removed.
                    edtTenDescricao.text = rtrim(dr("TenDescricao") & " ")
                Else
                    Me.ClientScripts.ClientAlert("Tipo Endereço Não Encontrado")
                End If
            Catch ex As Exception
                Me.ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close
        End If
    End Sub

    Sub DESABILITACAMPOS()
        edtTenDescricao.Enabled = False
    End Sub

    Sub hABILITACAMPOS()
        edtTenDescricao.Enabled = True
    End Sub
    Sub LimpaTela()
        ' Single spaces rather than empty strings; the RTrim checks in ExcluiRegistro and
        ' MOSTRADADOS still read them as blank.
        edtTenDescricao.text = " "
        lblTenCodigo.text = " "
    End Sub
    Sub validacampos()
        ' In a VB string \n is a literal backslash and n, not a line break; it is passed to
        ' allvalidator as part of the message.
        Dim msg As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        ' Checks the description with the nulo rule under the caption Tipo do Endereço;
        ' btnSalvarClick reads the outcome from Validacao.Result.
        Validacao.allvalidator(edtTenDescricao.Text, "nulo", "Tipo do Endereço", "finaliza", msg)

    End Sub
End Class
