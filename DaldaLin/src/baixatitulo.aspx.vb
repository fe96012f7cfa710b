' Code-behind for a page that looks up financial movements and records their payment and
' reconciliation dates. On first load, populalistpesquisa fills the filter lists. Button1 runs one
' stored-procedure search that feeds two grids: a read-only grid in pnlVisualizar and an editable
' grid in pnlAlterar. btnalterargrid switches to the edit panel. btnSalvarGrid then calls
' ListaOrdem, which saves each filled row through Gravar, reloads both grids and returns to view
' mode. All database calls share the single RotinasDll instance and the dr field, so each query is
' built, opened, read and closed in turn.
Imports library.Rotinas
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports library.validate
Imports library.Alerta
Imports library.ClientScripts
Imports library.menu
Imports DaldaLin.webforms

Public Class baixatitulo
    Inherits System.Web.UI.Page
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Shared reader field, reassigned by each of the two grid loaders and by Gravar.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile
    ''' <summary>
    ''' Toolbar buttons that Page_Load disables on the first request; no code here enables them
    ''' again.
    ''' </summary>
    Public btnPesquisar As Button, btnIncluir As Button, btnExcluir As Button, btnAlterar As Button
    Public btnSalvar As Button, btnCancelar As Button

#Region " Código gerado pelo Web Form Designer "

    'Chamada exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    Protected WithEvents Label33 As System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As System.Web.UI.WebControls.Label
    Protected WithEvents lstPesClassificacao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents lstPesDescricao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents lstPesConta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label27 As System.Web.UI.WebControls.Label
    Protected WithEvents lstFpgPesquisa As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents lsttipovalor As System.Web.UI.WebControls.DropDownList
    Protected WithEvents edtPEsValor As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label28 As System.Web.UI.WebControls.Label
    Protected WithEvents lstpespagefetuado As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label30 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTVENCINICIAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label29 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTVENCFINAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label26 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTPAGINICIAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTPAGFINAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTCANCINICIAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label23 As System.Web.UI.WebControls.Label
    Protected WithEvents EDTDTCANCFINAL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Read-only result grid, shown inside pnlVisualizar.
    ''' </summary>
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents PanelPesquisa As System.Web.UI.WebControls.Panel
    Protected WithEvents edtMovCodigo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents edtflagincatu As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents edtdtconciliacaoini As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents edtdtconciliacaofim As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlVisualizar As System.Web.UI.WebControls.Panel
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lsttipomovimento As System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlAlterar As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Editable copy of the same result set, inside pnlAlterar; ListaOrdem reads its template
    ''' controls by ID.
    ''' </summary>
    Protected WithEvents dgalterar As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnSalvarGrid As System.Web.UI.WebControls.Button
    Protected WithEvents btnalterargrid As System.Web.UI.WebControls.Button

    'NOTE: a declaração a seguir é requerida pelo Web Form Designer
    'Não a modifique
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer exige esta chamada de método
        'Não a modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' First request only: fill the filter lists and start with both result panels hidden until
        ' a search runs.
        If Not IsPostBack Then
            populalistpesquisa()
            Me.pnlAlterar.Visible = False
            Me.pnlVisualizar.Visible = False
            Me.btnIncluir.Enabled = False
            Me.btnAlterar.Enabled = False
            Me.btnExcluir.Enabled = False
            Me.btnSalvar.Enabled = False
            Me.btnCancelar.Enabled = False
            Me.btnPesquisar.Enabled = False
            ' Only Button1_Click makes btnalterargrid visible, and only btnalterargrid_Click makes
            ' btnSalvarGrid visible, so the edit-then-save sequence is enforced by visibility.
            Me.btnalterargrid.Visible = False
            Me.btnSalvarGrid.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Both grids are loaded from the same filters so that the view grid and the edit grid show the
    ''' same rows.
    ''' </summary>
    Sub carregadbGrid()
        CarregaDBGRidPesquisa()
        CarregaDBGridAlteracao()
    End Sub
    ''' <summary>
    ''' The RotinasDll calls build a procedure command, then each AddValue adds one parameter taken
    ''' from a filter control. The command is read back through RotinasDll.Comando, executed, and
    ''' bound to DgPesquisa.
    ''' </summary>
    Sub CarregaDBGRidPesquisa()

        RotinasDll.ExecSql("banco", "StpWebPesquisaBaixaPagamento", "StoredProcedure")
        ' Empty lower date bounds are passed with "01/01/1900" and empty upper bounds with
        ' "01/01/2055" as the fallback argument to Validacao.nulo. For example, a blank due-date
        ' range becomes 01/01/1900 to 01/01/2055. Lists fall back to 0, the value
        ' populalistpesquisa gives the "Todas" entries.
        RotinasDll.AddValue("@DTVENCINICIAL", Validacao.nulo(RTrim(EDTDTVENCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@DTPAGINICIAL", Validacao.nulo(RTrim(EDTDTPAGINICIAL.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@DTCANCINICIAL", Validacao.nulo(RTrim(EDTDTCANCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@PesClassificacao", Validacao.nulo(RTrim(lstPesClassificacao.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@TipoCOnta", Validacao.nulo(RTrim(lstPesConta.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FpgPesquisa", Validacao.nulo(RTrim(lstFpgPesquisa.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@DTVENCFINAL", Validacao.nulo(RTrim(EDTDTVENCFINAL.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@DTPAGFINAL", Validacao.nulo(RTrim(EDTDTPAGFINAL.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@DTCANCFINAL", Validacao.nulo(RTrim(EDTDTCANCFINAL.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@PesDescricao", Validacao.nulo(RTrim(lstPesDescricao.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@tipovalor", Validacao.nulo(RTrim(lsttipovalor.SelectedItem.Value), 0), SqlDbType.Char)
        ' An empty amount field falls back to 0 and is sent as Money.
        RotinasDll.AddValue("@PEsValor", Validacao.nulo(RTrim(edtPEsValor.Text), 0), SqlDbType.Money)
        RotinasDll.AddValue("@pespagefetuado", Validacao.nulo(RTrim(lstpespagefetuado.SelectedItem.Value), 0), SqlDbType.Char)
        RotinasDll.AddValue("@DTCONCINICIAL", Validacao.nulo(RTrim(edtdtconciliacaoini.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@DTCONCFINAL", Validacao.nulo(RTrim(edtdtconciliacaofim.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@TIPOMOVIMENTO", Validacao.nulo(RTrim(lsttipomovimento.SelectedItem.Value), 0), SqlDbType.Int)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            ' The grid binds straight to the open reader, so the rows are consumed during
            ' DataBind, before the connection is closed below.
            Me.DgPesquisa.DataSource = dr
            Me.DgPesquisa.DataBind()
        Catch excecao As Exception
            ' Any failure in opening, executing or binding is shown to the user as a browser alert
            ' and is not rethrown.
            ClientScripts.ClientAlert(excecao.Message)
        End Try
        ' The connection is closed only when it actually opened, so a failed Open does not lead to
        ' a second error here.
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub
    ''' <summary>
    ''' Copies the parameter list of CarregaDBGRidPesquisa exactly and binds the result to
    ''' dgalterar. If a filter changes in one method, change it in the other too, or the edit grid
    ''' will list different rows from the view grid.
    ''' </summary>
    Sub CarregaDBGridAlteracao()
        RotinasDll.ExecSql("banco", "StpWebPesquisaBaixaPagamento", "StoredProcedure")
        RotinasDll.AddValue("@DTVENCINICIAL", Validacao.nulo(RTrim(EDTDTVENCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@DTPAGINICIAL", Validacao.nulo(RTrim(EDTDTPAGINICIAL.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@DTCANCINICIAL", Validacao.nulo(RTrim(EDTDTCANCINICIAL.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@PesClassificacao", Validacao.nulo(RTrim(lstPesClassificacao.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@TipoCOnta", Validacao.nulo(RTrim(lstPesConta.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@FpgPesquisa", Validacao.nulo(RTrim(lstFpgPesquisa.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@DTVENCFINAL", Validacao.nulo(RTrim(EDTDTVENCFINAL.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@DTPAGFINAL", Validacao.nulo(RTrim(EDTDTPAGFINAL.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@DTCANCFINAL", Validacao.nulo(RTrim(EDTDTCANCFINAL.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@PesDescricao", Validacao.nulo(RTrim(lstPesDescricao.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@tipovalor", Validacao.nulo(RTrim(lsttipovalor.SelectedItem.Value), 0), SqlDbType.Char)
        RotinasDll.AddValue("@PEsValor", Validacao.nulo(RTrim(edtPEsValor.Text), 0), SqlDbType.Money)
        RotinasDll.AddValue("@pespagefetuado", Validacao.nulo(RTrim(lstpespagefetuado.SelectedItem.Value), 0), SqlDbType.Char)
        RotinasDll.AddValue("@DTCONCINICIAL", Validacao.nulo(RTrim(edtdtconciliacaoini.Text), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@DTCONCFINAL", Validacao.nulo(RTrim(edtdtconciliacaofim.Text), "01/01/2055"), SqlDbType.Char)
        RotinasDll.AddValue("@TIPOMOVIMENTO", Validacao.nulo(RTrim(lsttipomovimento.SelectedItem.Value), 0), SqlDbType.Int)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            Me.dgalterar.DataSource = dr
            Me.dgalterar.DataBind()
        Catch excecao As Exception
            ClientScripts.ClientAlert(excecao.Message)
        End Try
        If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Saves the edited rows, then reloads both grids so that they show the stored values. The edit
    ''' panel is made visible around the reload and hidden afterwards, leaving the page in view mode
    ''' with btnalterargrid offered again.
    ''' </summary>
    Private Sub btnSalvarGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalvarGrid.Click
        ListaOrdem("edtgriddtpag", dgalterar)
        dgalterar.Enabled = False
        Me.pnlVisualizar.Visible = True
        Me.pnlAlterar.Visible = True
        carregadbGrid()
        Me.pnlAlterar.Visible = False
        Me.btnalterargrid.Visible = True
        Me.btnSalvarGrid.Visible = False

    End Sub
    ''' <summary>
    ''' Goes through every grid row and looks up the row's controls by the fixed IDs edtgriddtpag,
    ''' edtgriddtconc and lstgriddtpag. A row is saved only when both date boxes exist and both
    ''' contain text. The Nome_Check argument is not read. The function returns True whatever
    ''' happens, so the result of the save reaches the user only through the alert.
    ''' </summary>
    Public Function ListaOrdem(ByVal Nome_Check As String, ByVal DataGrid As DataGrid) As Object
        Dim Item As DataGridItem
        Dim edtDataConc As TextBox
        Dim edtDataPag As TextBox
        Dim lstPagamento As DropDownList
        ' The "\n" here is a literal backslash-n pair, not a VB line break; it is passed as is to
        ' ClientAlert.
        Dim mensagem As String = "Verifique os seguintes : \n"
        ' Starts at 1 and becomes -1 on the first failed row. Later successes never reset it, so a
        ' single failure switches the final message to the error list.
        Dim resultado As Integer = 1
        For Each Item In DataGrid.Items

            edtDataPag = Item.FindControl("edtgriddtpag")
            edtDataConc = Item.FindControl("edtgriddtconc")
            lstPagamento = Item.FindControl("lstgriddtpag")

            If Not IsNothing(edtDataPag) And Not IsNothing(edtDataConc) Then
                If edtDataPag.Text <> "" And edtDataConc.Text <> "" Then
                    ' Cell 0 of the row supplies the movement code passed to Gravar, and the
                    ' dropdown supplies the settled flag.
                    If Not Gravar(DataGrid.Items(Item.ItemIndex).Cells(0).Text, edtDataPag.Text, edtDataConc.Text, lstPagamento.SelectedItem.Value) Then
                        resultado = -1
                        ' Example: if the rows with codes 12 and 15 fail, the alert text is
                        ' "Verifique os seguintes : \n12\n15\n".
                        mensagem = mensagem & DataGrid.Items(Item.ItemIndex).Cells(0).Text & "\n"
                    End If
                End If
            End If
        Next
        If resultado <> -1 Then
            ClientScripts.ClientAlert("TODOS OS TITULOS COM DATA PAGAMENTO E DATA CONCILIAÇÃO FORAM BAIXADOS COM SUCESSO!")
        Else
            ClientScripts.ClientAlert(mensagem)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Stores one row and returns True on success. Success means the procedure returns at least one
    ''' row; an empty result or an exception shows an alert and returns False. Exceptions are caught
    ''' here, so one failing row does not stop the rest of the loop in ListaOrdem.
    ''' </summary>
    Function Gravar(ByVal MovCodigo As String, ByVal DataPag As String, ByVal DataConc As String, ByVal Pagamento As String) As Boolean
        ' Builds the save command on the shared RotinasDll. Each call replaces the command used by
        ' the previous row in the ListaOrdem loop.
        RotinasDll.ExecSql("BANCO", "stpWebGravaBaixaTitulo", "StoredProcedure")
        ' The cell text falls back to 0 and is converted with CInt, so the procedure receives an
        ' integer key.
        RotinasDll.AddValue("@movCodigo", CInt(Validacao.nulo(RTrim(MovCodigo), 0)), SqlDbType.Int)
        RotinasDll.AddValue("@MovDataPagamento", Validacao.nulo(RTrim(DataPag), "01/01/1900"), SqlDbType.Char)
        RotinasDll.AddValue("@MovDataConciliacao", Validacao.nulo(RTrim(DataConc), "01/01/1900"), SqlDbType.Char)
        ' An empty flag is sent as "N".
        RotinasDll.AddValue("@MovFlagBaixa", Validacao.nulo(RTrim(Pagamento), "N"), SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            ' The return value is assigned only on this branch; in every other path the function
            ' keeps Boolean's default, False.
            If dr.Read Then
                Gravar = True
            Else
                ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch excecao As Exception
            ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " & excecao.Message)
        End Try
        ' Runs after both the success path and the caught-exception path, so each row's connection
        ' is closed before the next row reopens it.
        RotinasDll.Comando.Connection.Close()
    End Function
    Sub populalistpesquisa()
        ' Each list is filled from a query, with the given text and value columns. A "Todas" entry
        ' with value 0 is then added and selected, and the search procedure receives that 0 when
        ' no filter is chosen.
        RotinasDll.ShowList("SELECT clscodigo , clsdescricao FROM classificacao ORDER BY clsdescricao", "banco", lstPesClassificacao, "clsDescricao", "clscodigo")
        RotinasDll.InserirList(lstPesClassificacao, "Todas", 0)
        lstPesClassificacao.SelectedValue = 0

        ' The description filter gets only a placeholder with value 0. Nothing here loads real
        ' descriptions into it, so it sends 0 unless other code fills it.
        RotinasDll.InserirList(lstPesDescricao, "Selecione a Classificação", 0)
        lstPesDescricao.SelectedValue = 0

        RotinasDll.ShowList("SELECT fpgcodigo , fpgdescricao FROM formapagamento ORDER BY fpgdescricao", "banco", lstFpgPesquisa, "fpgDescricao", "fpgcodigo")
        RotinasDll.InserirList(lstFpgPesquisa, "Todas", 0)
        lstFpgPesquisa.SelectedValue = 0

        ' The account text joins bank, agency and account descriptions with spaces, and the value
        ' is the account code. The join with tipocontabanco only limits the list to accounts that
        ' have a matching account type.
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", Me.lstPesConta, "desc", "codigo")
        RotinasDll.InserirList(lstPesConta, "Todas", 0)
        lstPesConta.SelectedValue = 0

    End Sub

    ''' <summary>
    ''' Grid command handlers with empty bodies; calling them has no effect.
    ''' </summary>
    Sub RetornaCliente(ByVal source As Object, ByVal e As DataGridCommandEventArgs)


    End Sub

    Sub RetornaProduto(ByVal source As Object, ByVal e As DataGridCommandEventArgs)

    End Sub

    ''' <summary>
    ''' Toolbar handlers with empty bodies. Together with the buttons being disabled in Page_Load,
    ''' the toolbar performs no action on this page.
    ''' </summary>
    Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)
    End Sub
    Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
    End Sub
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
    End Sub
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)

    End Sub
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)

    End Sub
    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)
    End Sub
    Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Runs the search with the current filters and opens view mode. The edit grid is loaded as
    ''' well but stays hidden until btnalterargrid is clicked.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        carregadbGrid()
        Me.pnlAlterar.Visible = False
        Me.pnlVisualizar.Visible = True
        Me.btnalterargrid.Visible = True
        Me.btnSalvarGrid.Visible = False
    End Sub

    ''' <summary>
    ''' Switches to edit mode by showing and enabling the editable grid and offering the save button
    ''' instead of the edit button. No data is reloaded, so any edits apply to the rows from the
    ''' last search.
    ''' </summary>
    Private Sub btnalterargrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnalterargrid.Click
        Me.pnlAlterar.Visible = True
        Me.dgalterar.Enabled = True
        Me.pnlVisualizar.Visible = False
        Me.btnalterargrid.Visible = False
        Me.btnSalvarGrid.Visible = True
    End Sub
End Class
