''' <summary>
''' Maintains class records on a web form. A grid lists every class, clicking a row loads that
''' record into read-only fields, and buttons move the form between browse, insert, edit, delete and
''' save states. Each database call uses the shared RotinasDll command: ExecSql picks a stored
''' procedure, AddValue adds its parameters, then the code opens the connection, runs a reader and
''' closes it. The current record's key lives in lblTurCodigo and the pending mode ("I" insert, "A"
''' edit) in edtflagincatu, and both survive postbacks, so Save knows which action it is finishing.
''' </summary>
Public Class CadTurma
    Inherits System.Web.UI.Page

    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the key of the record on screen; delete, display and save all read it, and an empty or
    ''' "0" value means no record is selected.
    ''' </summary>
    Protected WithEvents lblTurCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents edtTurDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lstTurPeriodo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents lstCurCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents rdbTurFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    'definição dos botões
    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button

    Public webforms As New webforms
    ''' <summary>
    ''' One command object that each ExecSql call reconfigures, so a procedure's parameters must be
    ''' added after its own ExecSql and before Open.
    ''' </summary>
    Public RotinasDll As New Rotinas
    Public dr As System.Data.SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid

#Region " Código gerado pelo Web Form Designer "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Buttons, field locking and the course list are set up only on first load; on postbacks
        ' the controls keep their state and the list keeps its items.
        If Not IsPostBack Then
            botoesCadastro()
            DESABILITACAMPOS()
            PopulaList()

        End If
        ' Runs on every request, postbacks included, so the grid always shows current rows before
        ' any click handler runs.
        CarregaDbgrid()
    End Sub
    'rotina para converter a flag de ingreso no banco para o tipo boolean da tela
    Public Function ConvertFlag(ByVal flag)
        ' Case-insensitive: "f" and "F" give False; anything else, including "" or "A", gives
        ' True.
        Select Case UCase(flag)
            Case "F"
                Return False
            Case Else
                Return True
        End Select
    End Function
    'rotina para habilitar e desabilitar botões
    Public Function botoesCadastro()
        ' Browse state: only Incluir is enabled, until a grid row is picked.
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function


    Public Function BotoesErro()
        ' Every button is disabled, which CarregaDbgrid uses when the grid fails to load.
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
    Public Function BotoesMostrar()
        ' A loaded record may be inserted, edited or deleted, but not saved until a mode is
        ' chosen.
        btnIncluir.Enabled = True
        btnAlterar.Enabled = True
        btnExcluir.Enabled = True
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    Public Function botoesSalvar()
        ' Editing state: only Salvar and Cancelar are enabled, so the user must finish or abandon
        ' the pending change.
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = True
        btnCancelar.Enabled = True
        btnPesquisar.Enabled = False
    End Function

    'fim da rotina de botões

    Sub gotosair(ByVal obj As System.Object, ByVal e As System.EventArgs)
    End Sub
    'rotina ao clicar no botão incluir
    Sub btnIncluirClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        ' Clearing after enabling empties the key label, so the previous record's code is not
        ' carried into the insert.
        LimpaTela()
    End Sub
    'rotina ao clicar no botão Alterar
    Sub btnAlterarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' Unlike Incluir, the screen is not cleared, so the loaded values and key go to the
        ' update.
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub
    'rotina ao clicar no botão Excluir
    Sub btnExcluirClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        ' Buttons go back to browse state before the delete, so they stay there whether or not the
        ' delete succeeds.
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
        End If
        DESABILITACAMPOS()
    End Sub
    'rotina ao clicar no botão Salvar
    Sub btnSalvarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        validacampos()
        ' A Result of -1 means a check in validacampos failed; the buttons then stay in save state
        ' so the user can correct the fields and try again.
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
            End If
        Else
        End If
    End Sub
    'rotina ao clicar no botão Pesquisar
    Sub btnPesquisarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)

    End Sub
    'rotina ao clicar no botão Cancelar
    Sub btnCancelarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    'rotina para gravar o registro no banco
    Function GravaRegistro() As Boolean
        ' Calls stpWebGravaTurma with the form values plus the mode flag; the function returns
        ' False unless a row is read back.
        RotinasDll.ExecSql("BANCO", "stpWebGravaTurma", "StoredProcedure")
        RotinasDll.AddValue("@TurCodigo", Validacao.nulo(RTrim(lblTurCodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@CurCodigo", Validacao.nulo(RTrim(lstCurCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@TurDescricao", Validacao.nulo(edtTurDescricao.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbTurFlagSituacao.SelectedItem.Value, ""), SqlDbType.Char)
        RotinasDll.AddValue("@TurPeriodo", Validacao.nulo(RTrim(lstTurPeriodo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, "I"), SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            ' Gets a row back on success; for an insert that row's "Codigo" becomes the new key
            ' shown in lblTurCodigo, so the record stays selected.
            If dr.Read Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblTurCodigo.Text = (dr("Codigo"))
                    ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)
        End Try
        ' Runs after both success and failure, so the connection is not left open when the
        ' procedure throws.
        RotinasDll.Comando.Connection.Close()

    End Function
    'rotina para excluir registro do banco
    Function ExcluiRegistro() As Boolean
        ' Guards against deleting with no selection, such as after LimpaTela empties the key.
        If RTrim(lblTurCodigo.Text) <> "" And lblTurCodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiTurma", "StoredProcedure")
            RotinasDll.AddValue("@TurCodigo", lblTurCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' On failure the record is reloaded so the fields show what is still stored.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Turma não selecionada!")
        End If
    End Function
    Sub PopulaList()
        ' Fills the course list from Curso, sorted by description, with CurCodigo as each item's
        ' value.
        RotinasDll.ShowList("SELECT curCodigo, CurDescricao FROM Curso ORDER BY CurDescricao", "banco", lstCurCodigo, "CurDescricao", "CurCodigo")
        RotinasDll.InserirList(lstCurCodigo, "Selecione uma opção", 0)
        ' Puts a placeholder at index 0 and selects value 0, so the form starts with no course
        ' chosen.
        lstCurCodigo.SelectedValue = 0
    End Sub

    'rotina para carregar o dbgrid
    Sub CarregaDbgrid()
        ' The grid loads only while visible, sparing a database call when it is hidden.
        If Me.DgPesquisa.Visible Then
            RotinasDll.ExecSql("banco", "StpWebMostraTurmaDataGrid", "StoredProcedure")
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                ' The reader is bound directly, so DataBind must run while the connection is still
                ' open.
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                ' On a load error all buttons are disabled, so no action runs against a grid that
                ' failed to load.
                BotoesErro()
            End Try
            ' Close is only called when Open succeeded, because a failed Open leaves the connection closed.
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If

    End Sub
    'rotina para preencher os campos ao clicar no dbgrid 
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        ' Takes the key from the clicked row's first cell; for example "12" becomes "12 " and then
        ' "12" after RTrim.
        lblTurCodigo.Text = RTrim(e.Item.Cells(0).Text + " ")
        MOSTRADADOS()
        ' Order matters: the record is loaded first, then Alterar and Excluir are enabled and the
        ' fields are locked for viewing.
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    Sub MOSTRADADOS()
        ' Skips the query when no record is selected, so an empty or "0" key never reaches
        ' StpWebMostraTurma.
        If Not (RTrim(lblTurCodigo.Text) = "") And Not (RTrim(lblTurCodigo.Text) = "0") Then
            RotinasDll.ExecSql("banco", "StpWebMostraTurma", "StoredProcedure")
            RotinasDll.AddValue("@TurCodigo", lblTurCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                If dr.Read Then
                    ' Appending " " and then trimming turns a DBNull column into "" rather than an
                    ' error, since VB concatenation treats DBNull as an empty string.
                    lblTurCodigo.Text = RTrim(dr("TurCodigo") & " ")
                    lstCurCodigo.SelectedValue = RTrim(dr("Curcodigo") & " ")
                    edtTurDescricao.Text = RTrim(dr("TurDescricao") & " ")
                    ' Setting SelectedValue to a value missing from the list throws, and the Catch
                    ' below reports it as a display error.
                    rdbTurFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao") & " ")
                    lstTurPeriodo.SelectedValue = RTrim(dr("TurPeriodo") & " ")

                Else
                    ClientScripts.ClientAlert("Turma Não Encontrada")
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub

    Sub DESABILITACAMPOS()
        ' Only the four editable inputs are locked; the key is a label and is never editable.
        lstCurCodigo.Enabled = False
        edtTurDescricao.Enabled = False
        rdbTurFlagSituacao.Enabled = False
        lstTurPeriodo.Enabled = False
    End Sub

    Sub hABILITACAMPOS()
        lstCurCodigo.Enabled = True
        edtTurDescricao.Enabled = True
        rdbTurFlagSituacao.Enabled = True
        lstTurPeriodo.Enabled = True
    End Sub

    Sub LimpaTela()
        ' Only the description and key are cleared; the course, situation and period lists keep
        ' their current selections.
        edtTurDescricao.Text = ""
        lblTurCodigo.Text = ""
    End Sub

    Sub validacampos()
        ' The heading is passed to every check; the "\n" is escape text for the client-side alert
        ' message.
        Dim tituloval = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        ' Each call checks its value with the "nulo" rule and accumulates the outcome in
        ' Validacao, which btnSalvarClick reads through Result.
        Validacao.allvalidator(lstCurCodigo.SelectedItem.Value, "nulo", "Banco", "Curso", tituloval)
        Validacao.allvalidator(edtTurDescricao.Text, "nulo", "Banco", "Turma", tituloval)
        Validacao.allvalidator(rdbTurFlagSituacao.SelectedItem.Value, "nulo", "Situacao", "finaliza", tituloval)
    End Sub
End Class
