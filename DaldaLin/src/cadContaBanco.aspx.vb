Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient


Imports AjaxPro
Imports alertas
Imports menudll
Imports funcoes
Imports library
Imports crystalexport


Public Class CadContaBanco
    Inherits System.Web.UI.Page

    ' objetos publicos
    Public webforms As New webforms

    Public RotinasDll As New Rotinas
    Public dr As SqlDataReader
    Public alertas As New alerta
    Public ClientScripts As New clientscripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New utilitario
    Public xmlfile As New xmlfile

    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button

#Region " Código gerado pelo Web Form Designer "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Holds the code of the account being shown. It is set by a grid row command or by a
    ''' successful insert, and blank or "0" means no account is selected.
    ''' </summary>
    Protected WithEvents lblcbcCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents edtCbcDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lsttcocodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstageCodigo As System.Web.UI.WebControls.DropDownList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Page_Load runs before the button and grid event handlers, so the grid is bound here on every
    ''' request. Handlers that change data bind it again afterward, so the grid shows the result.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            botoesCadastro()
            DESABILITACAMPOS()
            PopulaList()
        End If
        CarregaDbgrid()
    End Sub

    ''' <summary>
    ''' Only "F" in either case gives False: "f" becomes "F" and returns False, while "T", "" or any
    ''' other text returns True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)

        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Idle state: only Incluir is usable. Every button-state function here leaves Pesquisar
    ''' disabled.
    ''' </summary>
    Function botoesCadastro()

        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False

    End Function
    ''' <summary>
    ''' Used when the grid cannot be loaded, so no action can start.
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
    ''' State after a row is chosen: the shown account can be changed or inactivated, or a new one
    ''' started.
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
    ''' Edit state: only Salvar and Cancelar stay enabled until the edit is saved or cancelled.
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
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
    End Sub

    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' The buttons go back to idle before deletion is tried. The grid is rebound and the fields
    ''' cleared only on success, and the fields end up disabled either way.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
        End If
        DESABILITACAMPOS()
    End Sub

    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        ' A Result of -1 stops here, so the fields stay enabled in edit mode. A failed
        ' GravaRegistro also leaves the user in edit mode, so they can retry.
        validacampos()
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

    'inclui ou atualiza
    Function GravaRegistro() As Boolean

        ' The parameters must be added after ExecSql and before the connection opens. The function
        ' returns True only when the procedure returns a row; otherwise it keeps the default
        ' False.
        RotinasDll.ExecSql("BANCO", "stpWebGravaContaBanco", "StoredProcedure")

        RotinasDll.AddValue("@CbcCodigo", Validacao.nulo(RTrim(lblcbcCodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@cbcDescricao", Validacao.nulo(edtCbcDescricao.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@ageCodigo", Validacao.nulo(lstageCodigo.SelectedItem.Value, 0), SqlDbType.Int)
        RotinasDll.AddValue("@tcoCodigo", Validacao.nulo(lsttcocodigo.SelectedItem.Value, 0), SqlDbType.Int)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), SqlDbType.Char)

        Try
            RotinasDll.comando.Connection.Open()
            dr = RotinasDll.comando.ExecuteReader()
            If dr.Read Then
                ' In insert mode the new key comes back in column Codigo. Writing it to
                ' lblcbcCodigo lets a later Alterar or Excluir act on the new record.
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblcbcCodigo.Text = dr("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch err As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & err.Message)
        End Try

        ' This runs after both success and a caught error, so the connection opened in the Try is
        ' released.
        RotinasDll.comando.Connection.Close()

    End Function

    Function ExcluiRegistro() As Boolean

        ' A blank code or "0" means nothing was selected, so no procedure is called and the
        ' function returns False.
        If RTrim(lblcbcCodigo.Text) <> "" And lblcbcCodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiBanco", "StoredProcedure")
            RotinasDll.AddValue("@cbcCodigo", lblcbcCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.comando.Connection.Open()
                RotinasDll.comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Marcado como Inativo com sucesso!")
                ExcluiRegistro = True
            Catch err As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & err.Message)
                ' On failure the selected account is read again, so the fields show its stored
                ' values.
                MOSTRADADOS()
            End Try
            RotinasDll.comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Conta não selecionada!")
        End If

    End Function

    Sub PopulaList()

        ' Agency entries show bank and agency descriptions joined by a space, carry the agency
        ' code as value, and are sorted by bank description. The lists are filled only on the
        ' first request.
        RotinasDll.ShowList("select " & _
                            "'desc' =( bc.bcndescricao + ' ' + ag.agedescricao ) ," & _
                            "'codigo' = ag.agecodigo " & _
                            "from  agencia ag, banco bc " & _
                            "where  ag.bcncodigo = bc.bcncodigo " & _
                            "order by bc.bcndescricao", "banco", lstageCodigo, "desc", "Codigo")

        ' The placeholder has value 0. This lets LimpaTela and this method select "no choice" by
        ' setting SelectedValue to 0.
        RotinasDll.InserirList(lstageCodigo, "Selecione uma opção", 0)

        lstageCodigo.SelectedValue = 0


        RotinasDll.ShowList("SELECT tcocodigo, tcodescricao FROM tipocontabanco ORDER BY tcoDescricao", "banco", lsttcocodigo, "tcoDescricao", "tcoCodigo")

        RotinasDll.InserirList(lsttcocodigo, "Selecione uma opção", 0)

        lsttcocodigo.SelectedValue = 0

    End Sub


    'Cria toda a Grid
    Sub CarregaDbgrid()

        ' While the grid is hidden, no query runs and the grid keeps whatever it last showed.
        If DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraContaBancodatagrid", "StoredProcedure")
            Try
                RotinasDll.comando.Connection.Open()
                dr = RotinasDll.comando.ExecuteReader()
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch err As Exception
                ClientScripts.ClientAlert(err.Message)
                ' A load failure disables every button, not just the grid.
                BotoesErro()
            End Try
            ' The connection is closed only if Open succeeded.
            If RotinasDll.comando.Connection.State = ConnectionState.Open Then
                RotinasDll.comando.Connection.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This is the grid row command: it loads the chosen account read-only and offers Incluir,
    ''' Alterar or Excluir (inactivate).
    ''' </summary>
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        ' The first cell of the clicked row holds the account code. Appending a space and trimming
        ' it again keeps the value a plain string, so "7" stays "7".
        lblcbcCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")

        MOSTRADADOS()
        BotoesMostrar()

        DESABILITACAMPOS()
    End Sub

    Sub MOSTRADADOS()
        ' Fills the fields from the saved account. The lists are set by value, so an agency or
        ' type code missing from a list raises an error, which the Catch reports.
        If RTrim(lblcbcCodigo.Text) <> "" And RTrim(lblcbcCodigo.Text) <> "0" Then

            RotinasDll.ExecSql("banco", "StpWebMostraContaBanco", "StoredProcedure")
            RotinasDll.AddValue("@cbcCodigo", lblcbcCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.comando.Connection.Open()
                dr = RotinasDll.comando.ExecuteReader()

                If dr.Read Then
                    edtCbcDescricao.Text = RTrim(dr("cbcDescricao") & " ")
                    lstageCodigo.SelectedValue = RTrim(dr("agecodigo") & " ")
                    lsttcocodigo.SelectedValue = RTrim(dr("tcocodigo") & " ")
                Else
                    ' No row came back for that code, and the fields keep their previous contents.
                    ClientScripts.ClientAlert("Agência Não Encontrada")
                End If

            Catch err As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & err.Message)
            End Try

            RotinasDll.comando.Connection.Close()

        End If
    End Sub

    Sub DESABILITACAMPOS()
        edtCbcDescricao.Enabled = False
        lstageCodigo.Enabled = False
        lsttcocodigo.Enabled = False
    End Sub

    Sub hABILITACAMPOS()
        edtCbcDescricao.Enabled = True
        lstageCodigo.Enabled = True
        lsttcocodigo.Enabled = True
    End Sub

    ''' <summary>
    ''' The lists reset to the 0 placeholder added in PopulaList. lblcbcCodigo is not touched here.
    ''' </summary>
    Sub LimpaTela()
        edtCbcDescricao.Text = ""
        lstageCodigo.SelectedValue = 0
        lsttcocodigo.SelectedValue = 0
    End Sub

    Sub validacampos()
        Dim strmens As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        ' Only the description is passed to the validator, under the label "Conta"; the agency and
        ' type lists are not checked here.
        Validacao.allvalidator(edtCbcDescricao.Text, "nulo", "Conta", "finaliza", strmens)
    End Sub

End Class
