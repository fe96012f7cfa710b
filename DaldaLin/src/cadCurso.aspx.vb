' Maintains course records (description, workload hours, status and registration date) through
' stored procedures run by the shared RotinasDll helper. On the first request the page fills the
' grid, leaves only Include enabled and locks the fields. Choosing a grid row loads that course
' through MOSTRADADOS. Include and Alter put "I" or "A" into edtflagincatu and unlock the fields,
' and Save then validates and calls GravaRegistro, which sends that mode flag so the procedure can
' insert or update. Every database method calls execsql before addValue, then opens the shared
' command's connection and closes it again.
Imports System.Web.UI.WebControls

Public Class cadCurso
    Inherits System.Web.UI.Page

    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Shared reader that GravaRegistro, CarregaDbgrid and MOSTRADADOS each reassign to the result
    ''' of the command they run.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

#Region " Código gerado pelo Web Form Designer "

    ''' <summary>
    ''' The Botoes* functions set the Enabled state of these buttons to show which actions the
    ''' current screen mode allows.
    ''' </summary>
    Public btnPesquisar As Button
    Public btnIncluir As Button
    Public btnExcluir As Button
    Public btnAlterar As Button
    Public btnSalvar As Button
    Public btnCancelar As Button
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents lblCodigo As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Key of the course on screen. Empty, " " or "0" means no course is selected, and
    ''' ExcluiRegistro and MOSTRADADOS refuse to run in that case.
    ''' </summary>
    Protected WithEvents lblCurCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblDataCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents lblDescricao As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents edtDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtCargaHoraria As System.Web.UI.WebControls.TextBox
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents rdbCurFlagSituacao As System.Web.UI.WebControls.RadioButtonList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Designer de Web Form requer esta chamada de método
        'Não a modifique com o editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs only on the first request. On postbacks the grid and the button states stay as the
        ' last event handler left them.
        If Not IsPostBack Then
            CarregaDbgrid()
            botoesCadastro()
            DESABILITACAMPOS()
        End If
    End Sub

    ''' <summary>
    ''' Only "F" or "f" gives False. Any other value, including an empty string, gives True, so "X"
    ''' returns True.
    ''' </summary>
    Public Function ConvertFlag(ByVal flag)
        Select Case UCase(flag)
            Case "F"
                ConvertFlag = False
            Case Else
                ConvertFlag = True
        End Select
    End Function

    ''' <summary>
    ''' Idle state: the only allowed action is starting a new record.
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
    ''' All actions off. CarregaDbgrid uses this when the grid cannot load, so the user cannot act
    ''' on an unknown list.
    ''' </summary>
    Public Function BotoesErro()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' Sets the same all-disabled state as BotoesErro.
    ''' </summary>
    Public Function BotoesAlterar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function
    ''' <summary>
    ''' A record is shown, so the user may alter it, delete it or start a new one.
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
    ''' Editing state: only Save and Cancel are allowed until the edit ends.
    ''' </summary>
    Public Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = True
        btnCancelar.Enabled = True
        btnPesquisar.Enabled = False

    End Function

    Public Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' LimpaTela runs after the mode is set and before the date is filled in. It blanks the key to
    ''' " ", so the save sends no existing code and the procedure inserts a new record.
    ''' </summary>
    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
        lblDataCadastro.Text = String.Format("{0:dd/MM/yyyy}", DateTime.Now)
    End Sub


    ''' <summary>
    ''' The key and field values are kept, so the save updates the course that is on screen.
    ''' </summary>
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub


    ''' <summary>
    ''' Buttons return to the idle state before the delete. The grid reload and screen clear happen
    ''' only if the delete succeeds, and the fields are locked in both cases.
    ''' </summary>
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
        End If
        DESABILITACAMPOS()
    End Sub


    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        validacampos()
        ' A Result of -1 is treated as failed validation, so nothing is saved. If GravaRegistro
        ' fails, Save and Cancel stay enabled so the user can retry.
        If Validacao.Result <> -1 Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
            End If
        End If


    End Sub

    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' Returns True only when the procedure sends back a row. If no row comes back or an exception
    ''' is thrown, the result stays at the default False. The connection close sits after the Try,
    ''' so it runs in both cases.
    ''' </summary>
    Public Function GravaRegistro() As Boolean

        'Seta o nome da stored procedure que será executada
        RotinasDll.execsql("BANCO", "stpWebGravaCurso", "StoredProcedure")

        RotinasDll.addValue("@CurCodigo", Validacao.nulo(RTrim(lblCurCodigo.Text), 0), SqlDbType.Int)
        RotinasDll.addValue("@CurDescricao", Validacao.nulo(edtDescricao.Text, ""), SqlDbType.Char)
        RotinasDll.addValue("@CurCargaHR", Validacao.nulo(edtCargaHoraria.Text, ""), SqlDbType.Int)
        RotinasDll.addValue("@CurDataCadastro", Validacao.nulo(lblDataCadastro.Text, ""), SqlDbType.SmallDateTime)
        ' The radio value is passed without the nulo wrapper. LimpaTela selects "A", so a new
        ' record always has a status.
        RotinasDll.addValue("@FlagSituacao", rdbCurFlagSituacao.SelectedItem.Value, SqlDbType.Char)
        RotinasDll.addValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), SqlDbType.Char) 'mas obs.:***** nunca pases os valores nos nulo.

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            If dr.Read Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    ' On insert, the returned "Codigo" column becomes the on-screen key, so a
                    ' later Alter or delete targets the new record.
                    lblCurCodigo.Text = dr("Codigo")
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
        RotinasDll.Comando.Connection.Close() 'sempre fechar a conexão com o banco
    End Function

    ''' <summary>
    ''' Returns False when no course is selected or the procedure throws. Any rows returned by the
    ''' delete procedure are ignored.
    ''' </summary>
    Public Function ExcluiRegistro() As Boolean

        If RTrim(lblCurCodigo.Text) <> "" And lblCurCodigo.Text <> "0" Then
            RotinasDll.execsql("banco", "stpWebExcluiCurso", "StoredProcedure")
            RotinasDll.addValue("@CurCodigo", lblCurCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' Reloads the fields after a failed delete, which the caller then leaves on
                ' screen.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Curso não selecionado!")
        End If

    End Function

    ''' <summary>
    ''' Does nothing while the grid is hidden. The reader is bound straight to the grid, so binding
    ''' must finish before the connection closes.
    ''' </summary>
    Public Sub CarregaDbgrid()
        'Carrega na grid os campo selecionados na store procedure para o usuario não ficar digitando coisas dentro da tela
        If DgPesquisa.Visible = True Then

            'Executa uma stored procedure
            RotinasDll.execsql("banco", "StpWebMostraCursoDataGrid", "StoredProcedure")
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()

            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
            'sempre verificar o status da conexão -> tem q estar fechada para poder abrir novamente 
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close() 'sempre fechar a conexão com o banco
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grid command handler. Cell 0 of the clicked row holds the course code, and appending " "
    ''' before RTrim turns a missing value into an empty string.
    ''' </summary>
    Public Sub RetornacLIENTE(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        lblCurCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    Public Sub MOSTRADADOS()

        ' Unlike the check in ExcluiRegistro, both comparisons here are trimmed, so a key of " "
        ' or "0 " also counts as no selection.
        If RTrim(lblCurCodigo.Text) <> "" And RTrim(lblCurCodigo.Text) <> "0" Then

            'Seta o nome da stored procedure que será executada
            RotinasDll.execsql("banco", "StpWebMostraCurso", "StoredProcedure")
            RotinasDll.addValue("@CurCodigo", lblCurCodigo.Text, SqlDbType.Int)
            Try

                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader

                If dr.Read Then
                    'passara os dados para os campos do formularios
                    edtDescricao.Text = RTrim(dr("CurDescricao") & " ")
                    lblDataCadastro.Text = String.Format("{0:dd/MM/yyyy}", dr("CurDataCadastro"))
                    edtCargaHoraria.Text = RTrim(dr("CurCargaHR") & " ")
                    ' The value must match an item in the list. Otherwise the setter throws, and
                    ' the Catch below shows it as a display error.
                    rdbCurFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao") & " ")

                Else
                    ClientScripts.ClientAlert("Curso Não Encontrado")
                End If

            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close() 'sempre fechar a conexão com o banco
        End If
    End Sub

    Public Sub DESABILITACAMPOS()
        edtCargaHoraria.Enabled = False
        edtDescricao.Enabled = False
        rdbCurFlagSituacao.Enabled = False
    End Sub
    Public Sub hABILITACAMPOS()
        rdbCurFlagSituacao.Enabled = True
        edtCargaHoraria.Enabled = True
        edtDescricao.Enabled = True
    End Sub
    ''' <summary>
    ''' Fields are set to " " rather than "". The key guards trim the value, so " " still means no
    ''' course is selected.
    ''' </summary>
    Public Sub LimpaTela()
        edtCargaHoraria.Text = " "
        edtDescricao.Text = " "
        lblCurCodigo.Text = " "
        rdbCurFlagSituacao.SelectedValue = "A"
    End Sub
    ''' <summary>
    ''' Messages build up in msg, and only the last call passes "finaliza", so any new field check
    ''' must go before that call.
    ''' </summary>
    Public Sub validacampos()
        Dim msg As String
        msg = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        Validacao.allvalidator(edtDescricao.Text, "nulo", "Nome do Curso", "", msg)
        Validacao.allvalidator(edtCargaHoraria.Text, "nulo", "Carga HR ", "finaliza", msg)
    End Sub
    Private Sub DgPesquisa_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DgPesquisa.SelectedIndexChanged

    End Sub
End Class
