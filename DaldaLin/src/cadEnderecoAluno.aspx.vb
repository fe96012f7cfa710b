''' <summary>
''' Maintains the address records of one student. The student code arrives in the query string and a
''' grid lists that student's addresses. Picking a row loads one address into the form, where it can
''' be viewed, edited or deleted. Every database call goes through RotinasDll: it is given a stored
''' procedure name, then its parameters, and then its shared command is opened, executed and closed.
''' Between clicks, the mode is held in edtflagincatu and the selected address code in lblendcodigo,
''' so both survive postbacks through the controls themselves. Which top buttons are enabled in each
''' state is read character by character from strings supplied by menu.
''' </summary>
Public Class CadEnderecoAluno
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'Chamada requerida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents edtEndRua As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndBairro As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndCidade As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndObs As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndComplemento As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndCEP As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndUF As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtEndPais As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstTenCodigo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblalunome As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Student code taken from the query string on first load. It scopes the grid and the saved
    ''' record, and it is appended to every redirect so the linked pages open on the same student.
    ''' </summary>
    Protected WithEvents LBLALUCODIGO As System.Web.UI.WebControls.Label
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Code of the address currently selected. Empty or "0" means no address is selected;
    ''' MOSTRADADOS and ExcluiRegistro both skip their database call in that case.
    ''' </summary>
    Protected WithEvents lblendcodigo As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label

    'OBSERVAÇÃO: a declaração do procedimento a seguir é exigida pelo Web Form Designer
    'Não se deve modificá-lo usando o editor de códigos.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: o procedimento a seguir é exigido pelo Web Form Designer
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

#Region "New Daldalin"

    Public webforms As New webforms()
    Public RotinasDll As New Rotinas()
    ''' <summary>
    ''' Single reader field that GravaRegistro, CarregaDbgrid and MOSTRADADOS each reassign from
    ''' RotinasDll's shared command.
    ''' </summary>
    Public dr As System.Data.SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts

    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button

    Public menu As New menu()
    Public btnPagamento As System.Web.UI.WebControls.Button
    Public btnEndereco As System.Web.UI.WebControls.Button
    Public btnMatricula As System.Web.UI.WebControls.Button
    Public btnAluno As System.Web.UI.WebControls.Button

    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

#End Region

#Region "inicialização do programa"

    ''' <summary>
    ''' Page_Load runs before the button and grid handlers on a postback. CarregaDbgrid therefore
    ''' runs here on every request, and the handlers that change data call it a second time
    ''' afterwards.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Coloque aqui o código do usuário para inicializar a página

        ClientScripts.ConfirmarExclusao(Me.btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")

        If Not Page.IsPostBack Then
            PopulaList()
            botoesCadastro()
            DESABILITACAMPOS()
            DesabilitaBotoes()
            ' Both an empty and a "0" student code leave the form without a student. The redirects
            ' write the key as lowercase alucodigo, and the query-string lookup matches it
            ' regardless of case.
            If Request.QueryString("aluCodigo") <> "" And Request.QueryString("aluCodigo") <> "0" Then
                LBLALUCODIGO.Text = Server.HtmlEncode(RTrim(Request.QueryString("aluCodigo")))
                ' MOSTRADADOS only queries when lblendcodigo already holds a code; otherwise this
                ' call leaves the fields as they are.
                MOSTRADADOS()
                HabilitaBotoes()
            End If
        End If
        CarregaDbgrid()
    End Sub


#End Region


    ''' <summary>
    ''' Any value other than "F", in either case, gives True. That includes an empty string, which
    ''' is what Mid returns when the requested position lies past the end of the menu string.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            ConvertFlag = False
        Else
            ConvertFlag = True
        End If
    End Function

    ''' <summary>
    ''' Idle state. Only Incluir (position 1) and Pesquisar (position 7) follow the menu string; the
    ''' other buttons are forced off. Across botoesCadastro, BotoesMostrar and botoesSalvar,
    ''' positions 1 to 5 map to Incluir, Alterar, Excluir, Salvar and Cancelar, position 7 maps to
    ''' Pesquisar, and position 6 is not read.
    ''' </summary>
    Function botoesCadastro()

        Me.btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 1, 1))
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesCadastro, 7, 1))


    End Function

    ''' <summary>
    ''' Turns off all six top buttons; CarregaDbgrid calls it when loading the grid fails.
    ''' </summary>
    Function BotoesErro()

        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False

    End Function


    ''' <summary>
    ''' Disables the same six buttons as BotoesErro.
    ''' </summary>
    Function BotoesAlterar()

        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = False

    End Function

    ''' <summary>
    ''' State after a grid row is picked. Incluir, Alterar, Excluir and Pesquisar follow positions
    ''' 1, 2, 3 and 7 of the menu string, while Salvar and Cancelar stay off until editing begins.
    ''' </summary>
    Function BotoesMostrar()

        Me.btnIncluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 1, 1))
        Me.btnAlterar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 2, 1))
        Me.btnExcluir.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 3, 1))
        Me.btnSalvar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesMostrar, 7, 1))

    End Function

    ''' <summary>
    ''' Editing state. Only Salvar, Cancelar and Pesquisar can be on, from positions 4, 5 and 7, so
    ''' no other record action can start mid-edit.
    ''' </summary>
    Function botoesSalvar()

        Me.btnIncluir.Enabled = False
        Me.btnAlterar.Enabled = False
        Me.btnExcluir.Enabled = False
        Me.btnSalvar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 4, 1))
        Me.btnCancelar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 5, 1))
        Me.btnPesquisar.Enabled = ConvertFlag(Mid(menu.GetBotoesSalvar, 7, 1))

    End Function
    '--> CONFIGURAÇÃO DO MENU SECUNDÁRIO
    Public Sub gotoAluno(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadAluno.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Public Sub gotoEndereco(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadEnderecoAluno.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Public Sub gotoMatricula(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadalututurma.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Public Sub gotoPagamentAluno(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("cadrecboleto.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    Public Sub gotoDigitalizar(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("caddigialuno.aspx?alucodigo=" & LBLALUCODIGO.Text)
    End Sub

    ''' <summary>
    ''' Disables all four secondary buttons, the same set DesabilitaBotoes turns off.
    ''' </summary>
    Public Sub MenuSecundario_Cadastro()

        Me.btnAluno.Enabled = False
        Me.btnEndereco.Enabled = False
        Me.btnMatricula.Enabled = False
        Me.btnPagamento.Enabled = False

    End Sub

    ''' <summary>
    ''' Same enabled pattern as HabilitaBotoes, but without the student-code check or the Visible
    ''' changes. btnEndereco stays off because it would reload this page.
    ''' </summary>
    Public Sub MenuSecundario_Liberado()

        Me.btnAluno.Enabled = True
        Me.btnEndereco.Enabled = False
        Me.btnMatricula.Enabled = True
        Me.btnPagamento.Enabled = True

    End Sub


    '--> BOTÕES SUPERIORES
    Public Sub gotosair(ByVal obj As Object, ByVal e As EventArgs)
    End Sub


    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
    End Sub

    ''' <summary>
    ''' Unlike Incluir, the fields are not cleared, so the loaded address is edited in place.
    ''' </summary>
    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' The buttons return to the idle state before the delete runs, whatever its outcome. On
    ''' failure ExcluiRegistro reloads the record instead, and the grid is left as it was.
    ''' </summary>
    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
            DESABILITACAMPOS()
        End If
    End Sub

    ''' <summary>
    ''' Validacao.Result equal to -1 is treated as a failed check, and nothing is saved. After a
    ''' successful save the grid is refreshed and the form returns to the idle, read-only state.
    ''' </summary>
    Public Sub btnSalvarClick(ByVal obj As Object, ByVal e As EventArgs)
        validacampos()
        If Not (Validacao.Result = -1) Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
            End If
        End If
    End Sub

    Public Sub btnPesquisarClick(ByVal obj As Object, ByVal e As EventArgs)
        ' Returns to the student page with pesquisa=0 added to the student code.
        Response.Redirect("cadaluno.aspx?alucodigo=" & LBLALUCODIGO.Text & "&pesquisa=0")
    End Sub

    ''' <summary>
    ''' Discards edits. The typed text is cleared, but the type list, situation and both codes keep
    ''' their values.
    ''' </summary>
    Public Sub btnCancelarClick(ByVal obj As Object, ByVal e As EventArgs)
        lblstatus.Text = ""
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

#Region "Gravação do registro"

    ''' <summary>
    ''' Returns True only when the procedure yields a row; an exception or an empty result leaves
    ''' the default False. Each text field is trimmed and handed to Validacao.nulo with 0, an empty
    ''' string, "A" or "I" as the fallback argument.
    ''' </summary>
    Public Function GravaRegistro() As Boolean

        RotinasDll.ExecSql("banco", "stpWebGravaEnderecoAluno", "StoredProcedure")
        RotinasDll.AddValue("@EndCodigo", Validacao.nulo(RTrim(lblendcodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@TenCodigo", Validacao.nulo(RTrim(lstTenCodigo.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@AluCodigo", Validacao.nulo(RTrim(LBLALUCODIGO.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@EndCep", Validacao.nulo(RTrim(edtEndCEP.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndPAis", Validacao.nulo(RTrim(edtEndPais.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndUf", Validacao.nulo(RTrim(edtEndUF.Text), ""), SqlDbType.Char)
        RotinasDll.AddValue("@EndCidade", Validacao.nulo(RTrim(edtEndCidade.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndBairro", Validacao.nulo(RTrim(edtEndBairro.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndRua", Validacao.nulo(RTrim(edtEndRua.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndComplemento", Validacao.nulo(RTrim(edtEndComplemento.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndReferencia", Validacao.nulo(RTrim(edtEndReferencia.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@EndObs", Validacao.nulo(RTrim(edtEndObs.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(rdbFlagSituacao.SelectedItem.Value, "A"), SqlDbType.Char)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, "I"), SqlDbType.Char)
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.Read() Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    ' For example, with mode "I" and a returned Codigo of 57, lblendcodigo becomes
                    ' "57". It keeps that value after LimpaTela, which does not touch it.
                    lblendcodigo.Text = dr("Codigo")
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
        ' Runs on both the success and the exception path, because the Try catches every
        ' Exception.
        RotinasDll.Comando.Connection.Close()
    End Function

    ''' <summary>
    ''' Deletes the address in lblendcodigo and returns True once the command runs without an
    ''' exception. With no selection it only shows a message and returns False.
    ''' </summary>
    Public Function ExcluiRegistro() As Boolean

        If RTrim(lblendcodigo.Text) <> "" And lblendcodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "stpWebExcluiEnderecoAluno", "StoredProcedure")
            RotinasDll.AddValue("@EndCodigo", lblendcodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                ' After a failed delete the record is read again, so the fields show what is
                ' stored.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            ClientScripts.ClientAlert("Endereço Aluno não selecionado!")
        End If
    End Function

#End Region

#Region "formatando datas"

#End Region

#Region "carregando list"

    Public Sub PopulaList()
        ' Fills the type list from TipoEndereco sorted by description, showing tenDescricao and
        ' storing tenCodigo as the value.
        RotinasDll.ShowList("SELECT tencodigo, tenDescricao FROM TipoEndereco ORDER BY TenDescricao", "banco", lstTenCodigo, "tenDescricao", "tenCodigo")
        ' A placeholder item with value 0 is inserted, and the next line selects it. Until the
        ' user picks a type, GravaRegistro would send 0 as @TenCodigo.
        RotinasDll.InserirList(Me.lstTenCodigo, "Selecione uma opção", 0)
        lstTenCodigo.SelectedValue = 0
    End Sub

#End Region
#Region "mostra itens no dbgrid"

    ''' <summary>
    ''' Binds the grid straight to the open reader, then closes the connection only if it is still
    ''' open. When loading fails, all top buttons are turned off through BotoesErro.
    ''' </summary>
    Public Sub CarregaDbgrid()
        If Me.DgPesquisa.Visible = True Then
            RotinasDll.ExecSql("banco", "StpWebMostraEnderecoAlunoDataGrid", "StoredProcedure")
            RotinasDll.AddValue("@aluCodigo", LBLALUCODIGO.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub

    Public Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        ' The first grid cell holds the address code. Appending a space and trimming turns a
        ' missing value into an empty string, which MOSTRADADOS treats as no selection.
        lblendcodigo.Text = RTrim(e.Item.Cells(0).Text + " ")
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' Loads one address by lblendcodigo into the form. It also overwrites LBLALUCODIGO with the
    ''' student stored on that address.
    ''' </summary>
    Public Sub MOSTRADADOS()

        If RTrim(lblendcodigo.Text) <> "" And RTrim(lblendcodigo.Text) <> "0" Then

            RotinasDll.ExecSql("banco", "StpWebMostraEnderecoAluno", "StoredProcedure")
            RotinasDll.AddValue("@endCodigo", lblendcodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader()
                If dr.Read() Then

                    ' Each column is concatenated with a space and then right-trimmed, so a null
                    ' column becomes an empty string instead of raising an error on assignment.
                    lblendcodigo.Text = RTrim(dr("EndCodigo") & " ")
                    LBLALUCODIGO.Text = RTrim(dr("AluCodigo") & " ")
                    edtEndCEP.Text = RTrim(dr("EndCep") & " ")
                    edtEndPais.Text = RTrim(dr("EndPAis") & " ")
                    edtEndUF.Text = RTrim(dr("EndUf") & " ")
                    edtEndCidade.Text = RTrim(dr("EndCidade") & " ")
                    edtEndBairro.Text = RTrim(dr("EndBairro") & " ")
                    edtEndRua.Text = RTrim(dr("EndRua") & " ")
                    edtEndComplemento.Text = RTrim(dr("EndComplemento") & " ")
                    edtEndReferencia.Text = RTrim(dr("EndReferencia") & " ")
                    edtEndObs.Text = RTrim(dr("EndObs") & " ")
                    ' SelectedValue must match an existing list item. If the stored type or
                    ' situation is not among the items, the assignment throws and the catch
                    ' reports it as ERRO EXIBIÇÃO.
                    lstTenCodigo.SelectedValue = RTrim(dr("TenCodigo") & " ")
                    rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao") & " ")

                Else
                    ClientScripts.ClientAlert("Endereço do Aluno Não Encontrado")
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub

#Region "habilitando e desabilitando campos"
    ''' <summary>
    ''' Locks every entry control, including the two code labels, so a loaded or idle record cannot
    ''' be edited until Incluir or Alterar unlocks it.
    ''' </summary>
    Public Sub DESABILITACAMPOS()
        lblendcodigo.Enabled = False
        lstTenCodigo.Enabled = False
        LBLALUCODIGO.Enabled = False
        edtEndCEP.Enabled = False
        edtEndPais.Enabled = False
        edtEndUF.Enabled = False
        edtEndCidade.Enabled = False
        edtEndBairro.Enabled = False
        edtEndRua.Enabled = False
        edtEndComplemento.Enabled = False
        edtEndReferencia.Enabled = False
        edtEndObs.Enabled = False
        rdbFlagSituacao.Enabled = False
    End Sub

    ''' <summary>
    ''' Inverse of DESABILITACAMPOS; both methods must cover the same controls.
    ''' </summary>
    Public Sub hABILITACAMPOS()
        lblendcodigo.Enabled = True
        lstTenCodigo.Enabled = True
        LBLALUCODIGO.Enabled = True
        edtEndCEP.Enabled = True
        edtEndPais.Enabled = True
        edtEndUF.Enabled = True
        edtEndCidade.Enabled = True
        edtEndBairro.Enabled = True
        edtEndRua.Enabled = True
        edtEndComplemento.Enabled = True
        edtEndReferencia.Enabled = True
        edtEndObs.Enabled = True
        rdbFlagSituacao.Enabled = True
    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Clears only the text boxes. The type list, the situation buttons and both codes keep their
    ''' values.
    ''' </summary>
    Public Sub LimpaTela()
        edtEndCEP.Text = ""
        edtEndPais.Text = ""
        edtEndUF.Text = ""
        edtEndCidade.Text = ""
        edtEndBairro.Text = ""
        edtEndRua.Text = ""
        edtEndComplemento.Text = ""
        edtEndReferencia.Text = ""
        edtEndObs.Text = ""
    End Sub

    ''' <summary>
    ''' Checks two fields: the address type and the CEP. VB keeps \n in the message as two
    ''' characters, a backslash and an n. Only the last call passes "finaliza".
    ''' </summary>
    Public Sub validacampos()
        Dim msg As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        Validacao.allvalidator(lstTenCodigo.SelectedItem.Value, "nulo", "Tipo Endereço", , msg)
        Validacao.allvalidator(edtEndCEP.Text, "nulo", "CEP", "finaliza", msg)

    End Sub

#Region "Menu secundário"

    ''' <summary>
    ''' Shows and enables the links to the student, enrollment and payment pages only when a student
    ''' code is present; otherwise all four are disabled. btnEndereco is made visible but left
    ''' disabled, since it points back to this page.
    ''' </summary>
    Public Sub HabilitaBotoes()
        If RTrim(LBLALUCODIGO.Text) <> "" And RTrim(LBLALUCODIGO.Text) <> "0" Then
            btnEndereco.Visible = True
            btnMatricula.Visible = True
            btnAluno.Visible = True
            btnPagamento.Visible = True
            Me.btnAluno.Enabled = True
            Me.btnEndereco.Enabled = False
            Me.btnMatricula.Enabled = True
            Me.btnPagamento.Enabled = True
        Else
            DesabilitaBotoes()
        End If
    End Sub

    ''' <summary>
    ''' Used on first load before the student code is known, and by HabilitaBotoes when the code is
    ''' empty or "0".
    ''' </summary>
    Public Sub DesabilitaBotoes()
        Me.btnAluno.Enabled = False
        Me.btnEndereco.Enabled = False
        Me.btnMatricula.Enabled = False
        Me.btnPagamento.Enabled = False
    End Sub

#End Region

End Class
