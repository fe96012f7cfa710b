' Runs a single-table maintenance screen for records that have a numeric code and a description,
' using a grid for selection and stored procedures for all database work. Page_Load fills the grid
' and locks the form only on the first request. After that, each button handler changes the state
' of the buttons and fields and calls the data routines. Three values carry state between
' postbacks: lblBcnCodigo holds the selected code, edtflagincatu holds the edit mode, and
' edtBcnDescricao holds the text being edited. GravaRegistro, ExcluiRegistro, CarregaDbgrid and
' MOSTRADADOS each set up a command on the shared RotinasDll, open its connection, execute it and
' then close it.
Imports System.Web.UI.WebControls

Public Class CadBanco
	Inherits System.Web.UI.Page
	Public webforms As New webforms
	Public RotinasDll As New Rotinas
	''' <summary>
	''' Shared reader that GravaRegistro, CarregaDbgrid and MOSTRADADOS each overwrite with the
	''' result of their own command.
	''' </summary>
	Public dr As System.Data.SqlClient.SqlDataReader
	Public alertas As New Alerta
	Public ClientScripts As New ClientScripts
	Public menu As New menu
	Public Validacao As New validate
	Public util As New Utilitario
	Public xmlfile As New xmlfile

	Public btnPesquisar As Button
	Public btnIncluir As Button
	Public btnExcluir As Button
	Public btnAlterar As Button
	Public btnSalvar As Button
	Public btnCancelar As Button
#Region " Código gerado pelo Web Form Designer "

       '''<summary>
       '''Método necessário para suporte ao Designer - não modificar
       '''o conteúdo deste método com o editor de código.
       '''</summary>
       <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

       End Sub
       Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
       ''' <summary>
       ''' Holds the edit mode: "I" after Incluir, "A" after Alterar and empty after Excluir.
       ''' Because it is posted back with the form, the mode survives until Salvar sends it to the
       ''' save procedure.
       ''' </summary>
       Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
       Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
       Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
       Protected WithEvents Label1 As System.Web.UI.WebControls.Label
       Protected WithEvents Label2 As System.Web.UI.WebControls.Label
       ''' <summary>
       ''' Holds the code of the current record between requests; an empty (after trimming) or "0"
       ''' value means nothing is selected.
       ''' </summary>
       Protected WithEvents lblBcnCodigo As System.Web.UI.WebControls.Label
       Protected WithEvents edtBcnDescricao As System.Web.UI.WebControls.TextBox
       Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
       Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel

       'OBSERVAÇÃO: a declaração de espaço reservado a seguir é exigida pelo Web Form Designer.
       'Não a exclua nem a mova.
       Private designerPlaceholderDeclaration As System.Object

       'OBSERVAÇÃO: a declaração do procedimento a seguir é exigida pelo Web Form Designer
       'Não a modifique com o editor de código.
       Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
           'CODEGEN: o código a seguir é exigido pelo Web Form Designer
           'Não o modifique com o editor de código.
           InitializeComponent()
       End Sub

#End Region

       Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
           'Introduza aqui o código de usuário para inicializar a página
           If Not IsPostBack Then
               Call CarregaDbgrid()
               Call botoesCadastro()
               Call DESABILITACAMPOS()

           End If
       End Sub

	''' <summary>
	''' Returns False only when the flag is "F" in either case. Any other value, including an empty
	''' string, gives True.
	''' </summary>
	Function ConvertFlag(ByVal flag) As Object
		If UCase(flag) = "F" Then
			Return False
		Else
			Return True
		End If
	End Function


	''' <summary>
	''' Idle state, where only Incluir is enabled.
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
	''' Disables every button; CarregaDbgrid uses this after the grid fails to load.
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
	''' Disables every button, the same as BotoesErro.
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
	''' A row is selected: Include, Alter and Delete are enabled, and the rest are off.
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
	''' Edit state, where only Salvar and Cancelar are enabled so the pending edit must be finished
	''' or dropped.
	''' </summary>
	Function botoesSalvar()
		btnIncluir.Enabled = False
		btnAlterar.Enabled = False
		btnExcluir.Enabled = False
		btnSalvar.Enabled = True
		btnCancelar.Enabled = True
		btnPesquisar.Enabled = False
	End Function

	Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)
	End Sub

#Region "Botões"
	''' <summary>
	''' LimpaTela runs last, so the old code is blanked and the save sends the include without a
	''' previously selected code.
	''' </summary>
	Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
		lblstatus.Text = ""
		edtflagincatu.Text = "I"
		hABILITACAMPOS()
		botoesSalvar()
		Call LimpaTela()
	End Sub
	''' <summary>
	''' Keeps the current code and description, so Salvar with mode "A" updates the record selected
	''' in the grid.
	''' </summary>
	Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
		lblstatus.Text = ""
		edtflagincatu.Text = "A"
		botoesSalvar()
		hABILITACAMPOS()
	End Sub

	''' <summary>
	''' Buttons return to idle before the delete runs. If the delete fails, ExcluiRegistro reloads
	''' the description through MOSTRADADOS and the screen is not cleared.
	''' </summary>
	Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)

		lblstatus.Text = ""
		edtflagincatu.Text = ""
		botoesCadastro()
		If ExcluiRegistro() Then
			Call CarregaDbgrid()
			LimpaTela()
		End If
		DESABILITACAMPOS()


	End Sub
	''' <summary>
	''' GravaRegistro runs only when validacampos leaves Validacao.Result other than -1. If the save
	''' fails, the buttons stay in the edit state so the user can retry.
	''' </summary>
	Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
		Call validacampos()
		If Validacao.Result <> -1 Then
			If GravaRegistro() Then
				Call CarregaDbgrid()
				Call botoesCadastro()
				Call LimpaTela()
			End If
		End If
	End Sub
	Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)

	End Sub
	Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
		lblstatus.Text = ""
		Call LimpaTela()
		Call botoesCadastro()
		Call DESABILITACAMPOS()
	End Sub

#End Region

#Region "Acessa banco de dados"
	''' <summary>
	''' Returns True only when the procedure yields a row; it stays False when no row is returned or
	''' an exception is caught. For an include, the new record's code is read from the returned
	''' "Codigo" column.
	''' </summary>
	Function GravaRegistro() As Boolean


		RotinasDll.ExecSql("BANCO", "stpWebGravaBanco", "StoredProcedure")
		RotinasDll.AddValue("@BcnCodigo", Validacao.nulo(RTrim(lblBcnCodigo.Text), 0), SqlDbType.Int)
           RotinasDll.AddValue("@BcnDescricao", Validacao.nulo(edtBcnDescricao.Text, ""), SqlDbType.Char)
		RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), SqlDbType.Char)

		Try
			RotinasDll.Comando.Connection.Open()
			dr = RotinasDll.Comando.ExecuteReader()
               If dr.Read Then
                   If RTrim(edtflagincatu.Text) = "I" Then
                       ' Storing the returned code means a later Alterar or Excluir acts on the
                       ' record just created.
                       lblBcnCodigo.Text = dr("Codigo")
                       ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                   Else
                       ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                   End If
                   GravaRegistro = True
               Else
                   ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
               End If
		Catch ex As Exception

			Me.ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & ex.Message)

		End Try
		RotinasDll.Comando.Connection.Close()

	End Function
	''' <summary>
	''' The guard rejects the " " left by LimpaTela, because RTrim turns it into "".
	''' </summary>
	Function ExcluiRegistro() As Boolean
		If RTrim(lblBcnCodigo.Text) <> "" And lblBcnCodigo.Text <> "0" Then
			RotinasDll.ExecSql("banco", "stpWebExcluiBanco", "StoredProcedure")
               RotinasDll.AddValue("@BcnCodigo", lblBcnCodigo.Text, SqlDbType.Int)

			Try
				RotinasDll.Comando.Connection.Open()
				' The reader's result is not inspected; success is reported whenever no exception
				' is thrown.
				RotinasDll.Comando.ExecuteReader()
				Me.ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
				ExcluiRegistro = True
			Catch ex As Exception
				Me.ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
				Call MOSTRADADOS()
			End Try
			RotinasDll.Comando.Connection.Close()
		Else
			Me.ClientScripts.ClientAlert("Banco não selecionado!")
		End If
	End Function
	''' <summary>
	''' Does nothing while the grid is hidden. Otherwise it binds the grid straight to a live
	''' reader, so the connection must stay open until DataBind has finished.
	''' </summary>
	Public Sub CarregaDbgrid()
		If DgPesquisa.Visible = True Then
			RotinasDll.ExecSql("banco", "StpWebMostraBancoDataGrid", "StoredProcedure")
			Try
				RotinasDll.Comando.Connection.Open()
				dr = RotinasDll.Comando.ExecuteReader()
				DgPesquisa.DataSource = dr
				DgPesquisa.DataBind()
			Catch ex As Exception
				Me.ClientScripts.ClientAlert(ex.Message)
				Call BotoesErro()

			End Try
			' Close is called only when Open succeeded.
			If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
				RotinasDll.Comando.Connection.Close()
			End If
		End If
	End Sub

	''' <summary>
	''' Grid item command handler. The first cell is taken as the record code; for example, a cell
	''' of "12" becomes "12 ", and RTrim turns that back into "12".
	''' </summary>
	Sub RetornacLIENTE(ByVal source As Object, ByVal e As DataGridCommandEventArgs)
		lblstatus.Text = ""

		lblBcnCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")

		Call MOSTRADADOS()

		Call BotoesMostrar()
		Call DESABILITACAMPOS()

	End Sub
	''' <summary>
	''' Does nothing unless a code is selected. For example, the " " from LimpaTela trims to "" and
	''' is skipped, so no query runs.
	''' </summary>
	Sub MOSTRADADOS()

		If RTrim(lblBcnCodigo.Text) <> "" And RTrim(lblBcnCodigo.Text) <> "0" Then

			RotinasDll.ExecSql("banco", "StpWebMostraBanco", "StoredProcedure")
               RotinasDll.AddValue("@BcnCodigo", lblBcnCodigo.Text, SqlDbType.Int)

			Try
				RotinasDll.Comando.Connection.Open()
				dr = RotinasDll.Comando.ExecuteReader()
                   If dr.Read Then
                       ' The trailing space is trimmed away again, so a description padded with
                       ' blanks comes back without trailing spaces.
                       edtBcnDescricao.Text = RTrim(dr("BcnDescricao") & " ")
                   Else
                       Me.ClientScripts.ClientAlert("Banco Não Encontrado")
                   End If

			Catch ex As Exception
				Me.ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
			End Try
			RotinasDll.Comando.Connection.Close()
		End If
	End Sub
#End Region

#Region "Visualiza/desabilita campos "
	Sub DESABILITACAMPOS()
		edtBcnDescricao.Enabled = False
	End Sub
	Sub hABILITACAMPOS()
		edtBcnDescricao.Enabled = True
	End Sub

	Sub LimpaTela()
		' Sets a single space rather than an empty string; the routines that read these values
		' trim first and treat it as empty.
		edtBcnDescricao.Text = " "
		lblBcnCodigo.Text = " "
	End Sub

#End Region

#Region "Validações"
	''' <summary>
	''' Checks only that the description is filled in. The result is left in Validacao.Result, which
	''' btnSalvarClick reads; the "\n" in the message is intended as a line break in the browser
	''' alert.
	''' </summary>
	Sub validacampos()
		Dim msg As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
		Validacao.allvalidator(edtBcnDescricao.Text, "nulo", "Tipo do Funcionário", "finaliza", msg)
	End Sub

#End Region


End Class
