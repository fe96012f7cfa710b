' Code-behind for a page that lists, shows, adds, edits and deletes bank branch records through
' stored procedures. Page_Load fills the bank drop-down on the first request and rebinds the grid
' on every request. Choosing a grid row puts its code in lblageCodigo, and MOSTRADADOS then loads
' that record. The add and edit handlers write "I" or "A" into edtflagincatu, and GravaRegistro
' sends that flag to the save procedure. The Botoes* methods switch the six buttons between idle,
' show and edit modes, and each database method opens and closes the shared RotinasDll command
' itself.
Option Strict Off
Option Explicit On

Imports system
Imports system.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Public Class CadAgencia
    Inherits System.Web.UI.Page

    Public webforms As New webforms
    ''' <summary>
    ''' Every database method here uses this object the same way: ExecSql prepares Comando, AddValue
    ''' adds parameters, and the method then opens and closes Comando.Connection around the call.
    ''' </summary>
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Holds the most recent reader and is reassigned by each method that reads from the database.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

    ''' <summary>
    ''' The Enabled state of these six buttons is always set together by one of the Botoes* methods,
    ''' which is how the page shows its current mode.
    ''' </summary>
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button


#Region " Código gerado pelo Web Form Designer "

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the code of the current record across postbacks. An empty value or "0" means no branch
    ''' is selected.
    ''' </summary>
    Protected WithEvents lblageCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents edtAgeDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents lstBcnCodigo As System.Web.UI.WebControls.DropDownList

    'Chamada exigida pelo Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As Object


#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer é necessário para a chamada do método InitializeComponent.
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Button state, field locking and the bank list are set up only on the first request, so
        ' later postbacks keep whatever state the handlers left.
        If Not IsPostBack Then
            botoesCadastro()
            DESABILITACAMPOS()
            PopulaList()
        End If
        ' The grid is rebound on every request, including postbacks, before any button handler
        ' runs.
        CarregaDbgrid()
    End Sub

#Region " Chamadas de Funções do Sistema "
    ''' <summary>
    ''' The test ignores case, so "f" also returns False. Every other value, including an empty
    ''' string, returns True.
    ''' </summary>
    Public Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            convertflag = False
        Else
            convertflag = True
        End If
    End Function

    ''' <summary>
    ''' Idle mode: only Incluir is enabled.
    ''' </summary>
    Public Function botoesCadastro()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Used when the grid cannot be loaded; every button is disabled.
    ''' </summary>
    Public Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    Public Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' After a grid row is chosen, the user may start a new branch or edit or delete the shown one.
    ''' </summary>
    Public Function BotoesMostrar()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = True
        btnExcluir.Enabled = True
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Edit mode: only Salvar and Cancelar are enabled until the user saves or cancels.
    ''' </summary>
    Public Function botoesSalvar()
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
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        ' The code label is cleared, so a new record is not sent with the code of a branch that
        ' was shown before.
        LimpaTela()
    End Sub

    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        ' lblageCodigo is left as it is, so the save applies to the branch currently shown.
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        ' The grid is reloaded and the screen cleared only when the delete succeeds. On failure,
        ' ExcluiRegistro shows the record again.
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
        End If
        DESABILITACAMPOS()
    End Sub


    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        validacampos()
        ' A Result of -1 from validacampos stops the save. The fields and the Salvar/Cancelar
        ' buttons then stay as they are, so the user can correct the input and try again.
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
            End If
        End If
    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub

    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    Function GravaRegistro() As Boolean
        RotinasDll.ExecSql("BANCO", "stpWebGravaAgencia", "StoredProcedure")
        ' The four parameters take their values from the screen, and Validacao.nulo supplies 0 or
        ' "" as the fallback for each one.
        RotinasDll.AddValue("@AgeCodigo", Validacao.nulo((RTrim(lblageCodigo.Text)), 0), SqlDbType.Int)
        RotinasDll.AddValue("@AgeDescricao", Validacao.nulo(edtAgeDescricao.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@BcnCodigo", Validacao.nulo(lstBcnCodigo.SelectedValue(), ""), SqlDbType.Char)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.Read() Then
                ' On an insert, the Codigo column of the row returned by the procedure becomes the
                ' current code. On an update, the code already shown is kept.
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblageCodigo.Text = dr.Item("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                ' If no row comes back or an exception is caught, the function returns its default
                ' value, False.
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch Exp As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & Exp.Message)
        End Try
        ' The Catch does not rethrow, so this Close runs after both success and failure.
        RotinasDll.Comando.Connection.Close()
    End Function

    Function ExcluiRegistro() As Boolean
        ' The same guard as MOSTRADADOS: nothing is deleted unless a real code is selected.
        If (RTrim(lblageCodigo.Text) <> "") And lblageCodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiBanco", "StoredProcedure")
            RotinasDll.AddValue("@AgeCodigo", lblageCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch Exp As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & Exp.Message)
                ' After a failed delete, the record's fields are read again so the screen still
                ' shows it.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Agência não selecionada!")
        End If
    End Function

    Sub PopulaList()
        RotinasDll.ShowList("SELECT BcnCodigo, BcnDescricao FROM Banco ORDER BY bcnDescricao", "banco", lstBcnCodigo, "bcnDescricao", "bcnCodigo")
        ' The prompt entry goes in at index 0. The next line then selects the item whose value is
        ' 0.
        RotinasDll.InserirList(lstBcnCodigo, "Selecione uma opção", 0)
        lstBcnCodigo.SelectedValue = 0
    End Sub

    Sub CarregaDbgrid()
        ' A hidden grid is neither queried nor bound.
        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraAgenciaDataGrid", "StoredProcedure")
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch Exp As Exception
                ClientScripts.ClientAlert(Exp.Message)
                BotoesErro()
            End Try
            ' The connection is closed only if it is open, because Open itself may have thrown.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then RotinasDll.Comando.Connection.Close()
        End If
    End Sub

    Sub RetornacLIENTE(ByVal source As Object, ByVal e As DataGridCommandEventArgs)
        lblstatus.Text = ""
        ' Cell 0 of the clicked row holds the branch code. Appending a space and then calling
        ' RTrim returns the cell text without trailing spaces.
        lblageCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    Sub MOSTRADADOS()
        ' Example: a label holding "   " trims to "" and fails the check, so no query runs.
        If (RTrim(lblageCodigo.Text) <> "") And (RTrim(lblageCodigo.Text) <> "0") Then
            RotinasDll.ExecSql("banco", "StpWebMostraAgencia", "StoredProcedure")
            RotinasDll.AddValue("@AgeCodigo", lblageCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.Read() Then
                    edtAgeDescricao.Text = RTrim(dr.Item("AgeDescricao") & " ")
                    ' The bank code is trimmed of column padding and must match the value of an
                    ' item loaded by PopulaList.
                    lstBcnCodigo.SelectedValue = RTrim(dr.Item("bcncodigo") & " ")
                Else
                    ClientScripts.ClientAlert("Agência Não Encontrada")
                End If
            Catch Exp As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & Exp.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub

    Sub DESABILITACAMPOS()
        edtAgeDescricao.Enabled = False
        lstBcnCodigo.Enabled = False
    End Sub

    Sub hABILITACAMPOS()
        edtAgeDescricao.Enabled = True
        lstBcnCodigo.Enabled = True
    End Sub

    Sub LimpaTela()
        ' Only the description and code are cleared; the bank drop-down keeps its current
        ' selection.
        edtAgeDescricao.Text = ""
        lblageCodigo.Text = ""
    End Sub

    Sub validacampos()
        Dim msgerro As String
        ' VB does not treat \n as an escape, so the backslash and the n are passed to Validacao
        ' exactly as written.
        msgerro = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        ' The bank is checked first and the description second; only the description call passes
        ' "finaliza".
        Validacao.allvalidator(lstBcnCodigo.SelectedItem.Value, "nulo", "Banco", "", msgerro)
        Validacao.allvalidator(edtAgeDescricao.Text, "nulo", "Agência", "finaliza", msgerro)
    End Sub

#End Region

End Class
