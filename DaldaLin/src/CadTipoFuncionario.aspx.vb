' Maintains a table of employee types on a Web Forms page. A grid lists every record, and choosing
' a row loads its code, description and situation flag into the form. Buttons then include, alter,
' delete, save or cancel. The text box edtflagincatu holds the mode ("I" or "A") across postbacks
' and is sent to the save procedure, while lblTfuCodigo holds the selected key used by show, save
' and delete. Each database call follows the same order on the shared RotinasDll object: ExecSql
' prepares the command, AddValue adds parameters, then the connection is opened, read and closed.
Imports System.Web.UI.WebControls
Imports library.checabotao

Public Class CadTipoFuncionario
    Inherits System.Web.UI.Page

    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents edtTFuDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTfuCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents rdbTfuFlagSituacao As System.Web.UI.WebControls.RadioButtonList

    ''' <summary>
    ''' These helper objects are created with each page instance, so the reader dr and the command
    ''' inside RotinasDll last for a single request only.
    ''' </summary>
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts, menu As New menu, Validacao As New validate, util As New Utilitario, xmlfile As New xmlfile()
    ''' <summary>
    ''' Plain Button fields with no WithEvents; the Botoes* methods set their Enabled state to match
    ''' the screen's current mode.
    ''' </summary>
    Public btnPesquisar As Button, btnIncluir As Button, btnExcluir As Button, btnAlterar As Button, btnSalvar As Button, btnCancelar As Button


#Region " Código gerado pelo Web Form Designer "

    'Chamada exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'OBSERVAÇÃO: a linha a seguir é exigida pelo Web Form Designer.
    'Não a exclua ou mova.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o Web Form Designer exige essa chamada de método.
        'Não a modifique com o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only the first request fills the grid, sets the browse buttons and locks the fields;
    ''' postbacks keep those states through the controls' own state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzir aqui o código de usuário para inicializar a página
        If Not IsPostBack Then
            CarregaDbgrid()
            botoesCadastro()
            DESABILITACAMPOS()
        End If
    End Sub

    ''' <summary>
    ''' Only "F", in either case, gives False; anything else, such as "f" → False but "A" or an
    ''' empty value → True, gives True.
    ''' </summary>
    Public Function ConvertFlag(ByVal flag)
        Select Case UCase(flag)
            Case "F"
                Return False
            Case Else
                Return True
        End Select


    End Function
    ''' <summary>
    ''' Browse state, in which only Incluir is enabled.
    ''' </summary>
    Public Function botoesCadastro()
        Me.btnIncluir.Enabled = True
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Used when the grid fails to load: every button is turned off.
    ''' </summary>
    Public Function BotoesErro()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Turns off all six buttons, exactly as BotoesErro does.
    ''' </summary>
    Public Function BotoesAlterar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' State after a grid row is chosen: the record can be altered, deleted, or a new one included.
    ''' </summary>
    Public Function BotoesMostrar()
        Me.btnIncluir.Enabled = True
        Me.btnAlterar.Enabled = True
        Me.btnExcluir.Enabled = True
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Edit state, in which only Salvar and Cancelar are enabled until one of them ends the edit.
    ''' </summary>
    Public Function botoesSalvar()
        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = True
        Me.btnCancelar.Enabled = True
        Me.btnPesquisar.Enabled = False
    End Function

    Public Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' The mode is set to "I" before LimpaTela resets the code label, so the new record does not
    ''' take the previously selected code.
    ''' </summary>
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        Me.edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
    End Sub

    ''' <summary>
    ''' Mode "A" keeps lblTfuCodigo and the loaded values, so saving sends the shown record's code.
    ''' </summary>
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        Me.edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' The mode is cleared, the record is deleted, and then the grid is reloaded so the removed row
    ''' disappears.
    ''' </summary>
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        ExcluiRegistro()
        CarregaDbgrid()
        LimpaTela()
        DESABILITACAMPOS()
    End Sub

    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' btnSalvarClick reads Validacao.Result after validation; -1 skips the save and leaves the
        ' form in edit state.
        validacampos()
        If Not Validacao.Result = -1 Then
            GravaRegistro()
            CarregaDbgrid()
            botoesCadastro()
            LimpaTela()
        End If
    End Sub

    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)

    End Sub

    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    Public Sub GravaRegistro()
        RotinasDll.ExecSql("BANCO", "stpWebGravaTipoFuncionario", "StoredProcedure")
        ' A blank or spaces-only code label is trimmed and passed through Validacao.nulo with 0 as
        ' its fallback.
        RotinasDll.AddValue("@TfuCodigo", Validacao.nulo(RTrim(lblTfuCodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@TfuDescricao", Validacao.nulo(edtTFuDescricao.Text, ""), SqlDbType.Char)
        ' Needs an item to be selected in the radio list; LimpaTela selects "A" for new records,
        ' and MOSTRADADOS selects the stored value.
        RotinasDll.AddValue("@TfuFlagSituacao", rdbTfuFlagSituacao.SelectedItem.Value, SqlDbType.Char)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            ' The procedure returns a row on success; on include, its Codigo column holds the new
            ' key, which is copied into the label.
            If dr.Read() Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblTfuCodigo.Text = dr.Item("Codigo")
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " + ex.Message)
        End Try
        ' Placed after the Try block, so the connection is closed on both the success path and the
        ' error path.
        RotinasDll.Comando.Connection.Close()
    End Sub

    Public Sub ExcluiRegistro()
        ' Blocks deletion when no row is chosen, for example after LimpaTela sets the label to "
        ' ", which RTrim reduces to "".
        If RTrim(lblTfuCodigo.Text) <> "" And lblTfuCodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiTipoFuncionario", "StoredProcedure")
            RotinasDll.AddValue("@TfuCodigo", lblTfuCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                ' The reader's result is not read; the call only runs the delete procedure.
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " + ex.Message)
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Tipo Funcionário não selecionado!")
        End If
    End Sub

    ''' <summary>
    ''' Runs the query only while the grid is visible, and binds the open reader directly as the
    ''' data source.
    ''' </summary>
    Public Sub CarregaDbgrid()
        If DgPesquisa.Visible Then
            RotinasDll.ExecSql("banco", "StpWebMostraTipoFuncionarioDataGrid", "StoredProcedure")
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
            ' Checks the state first because Open itself may have failed inside the Try block.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub

    Public Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        ' Reads the key from the row's first cell; appending " " before RTrim turns Nothing into
        ' "", and "12" becomes "12 " and then "12".
        lblTfuCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' Uses the same empty-or-"0" guard as ExcluiRegistro before querying a single record.
    ''' </summary>
    Public Sub MOSTRADADOS()
        If RTrim(lblTfuCodigo.Text) <> "" And RTrim(lblTfuCodigo.Text) <> "0" Then
            RotinasDll.ExecSql("banco", "StpWebMostraTipoFuncionario", "StoredProcedure")
            RotinasDll.AddValue("@TfuCodigo", lblTfuCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                If dr.Read Then
                    edtTFuDescricao.Text = RTrim(dr.Item("TfuDescricao") & " ")
                    ' If the stored flag is not an item of the radio list, setting SelectedValue
                    ' throws, and the Catch below shows that error.
                    rdbTfuFlagSituacao.SelectedValue = RTrim(dr.Item("TfuFlagSituacao") & " ")
                Else
                    ClientScripts.ClientAlert("Tipo Funcionário Não Encontrado")
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " + ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If


    End Sub


    Public Sub DESABILITACAMPOS()
        edtTFuDescricao.Enabled = False
        rdbTfuFlagSituacao.Enabled = False
    End Sub
    Public Sub hABILITACAMPOS()
        rdbTfuFlagSituacao.Enabled = True
        edtTFuDescricao.Enabled = True
    End Sub
    ''' <summary>
    ''' Fields are set to a single space rather than left empty, and the situation flag defaults to
    ''' "A", which must be one of the radio list's values.
    ''' </summary>
    Public Sub LimpaTela()
        edtTFuDescricao.Text = " "
        lblTfuCodigo.Text = " "
        rdbTfuFlagSituacao.SelectedValue = "A"
    End Sub

    Public Sub validacampos()
        Dim strMsg As String
        ' In VB, "\n" is two literal characters and not a line break; the text passes to
        ' allvalidator unchanged.
        strMsg = "Atenção! Verifique o(s) seguinte(s) campo(s): " + "\n"
        Validacao.allvalidator(edtTFuDescricao.Text, "nulo", "Tipo do Funcionário", "finaliza", strMsg)
    End Sub

    Private Sub DgPesquisa_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DgPesquisa.SelectedIndexChanged

    End Sub

End Class
