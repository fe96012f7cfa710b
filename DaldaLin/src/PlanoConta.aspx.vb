' Code-behind for a web form that maintains one chart-of-accounts record: it loads a record by
' code, lets the user insert, change or delete it through stored procedures, and offers a search
' panel whose grid feeds a chosen row back into the form. State shared between the handlers lives
' in the page controls: lblPlcCodigo holds the current record code, the hidden edtflagincatu holds
' the edit mode, and btnPesquisar's caption records which panel is showing. Every database call
' follows the same order: RotinasDll.ExecSql names the connection key and procedure, AddValue adds
' the parameters, then Comando's connection is opened, executed and closed. lstconta must be
' filled by PopulaList before MOSTRADADOS selects a value in it.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports menudll
Imports funcoes

Public Class PlanoConta
    Inherits System.Web.UI.Page
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Reader shared by GravaRegistro, MOSTRADADOS and Button1_Click; each assigns a fresh reader
    ''' before reading it.
    ''' </summary>
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button


#Region " Código do Web Form Designer "
    'Esta chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents edtflagincatu As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnPlano As System.Web.UI.WebControls.Button
    Protected WithEvents BtnItens As System.Web.UI.WebControls.Button
    Protected WithEvents pnlPlcCOnta As System.Web.UI.WebControls.Panel
    Protected WithEvents edtObservacoes As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents rdbFlagSituacao As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents edtdiavencimenento As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents edtanovigencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lstconta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblPlcCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblCadastro As System.Web.UI.WebControls.Label
    Protected WithEvents pnlCadastro As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents lblAReceber As System.Web.UI.WebControls.Label
    Protected WithEvents lblpagcodigo As System.Web.UI.WebControls.Label
    Protected WithEvents DgPesquisa As System.Web.UI.WebControls.DataGrid
    Protected WithEvents pnlInsert As System.Web.UI.WebControls.Panel
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Label29 As System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As System.Web.UI.WebControls.Label
    Protected WithEvents pnlPesquisa As System.Web.UI.WebControls.Panel
    Protected WithEvents lbldatacadastro As System.Web.UI.WebControls.Label
    Protected WithEvents edtDescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents edtPesNomePlanoConta As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstPesConta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents lsttipomovimento As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents lstpestipomovimento As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents edtpesano As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstmesini As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstmesfim As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstpesmesini As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lstpesmesfim As System.Web.UI.WebControls.DropDownList

    'Declaração exigida pelo Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esta chamada de método
        'Não a modifique com o editor de códigos.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The delete confirmation is attached on every request, while list filling, button state and
    ''' panel choice happen only on the first request, so later postbacks keep what the handlers
    ''' set.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")
        If Not IsPostBack Then

            PopulaList()

            'coloca os botões em estado inicial
            botoesCadastro()

            'desabilita todos os campos do formulário
            DESABILITACAMPOS()

            ' mudança de paineis
            DesabilitaBotoes()
            pnlPlcCOnta.Visible = True
            pnlPesquisa.Visible = False

            ' A missing query key yields Nothing, which VB string comparison treats as equal to
            ' "", so the form opens empty unless a nonzero code is given; both tests run because
            ' And does not short-circuit.
            If (Request.QueryString("PLCCodigo") <> "" And Request.QueryString("PLCCodigo") <> "0") Then

                ' The encoded code later reaches the procedures as an Int parameter, so a
                ' non-numeric value fails there and is reported through the catch in MOSTRADADOS.
                lblPlcCodigo.Text = Server.HtmlEncode(RTrim(Request.QueryString("PLCCodigo")))
                MOSTRADADOS()
                HabilitaBotoes()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Only "F", in either case, maps to False; any other value, including an empty one, maps to
    ''' True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Idle state: only Incluir and Pesquisar are usable.
    ''' </summary>
    Function botoesCadastro()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = True
    End Function

    ''' <summary>
    ''' Disables all six form buttons; after a failed search Button1_Click turns Pesquisar back on.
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
    ''' Same result as BotoesErro: every form button disabled.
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
    ''' State for a displayed record: Incluir, Alterar, Excluir and Pesquisar on, Salvar and
    ''' Cancelar off.
    ''' </summary>
    Function BotoesMostrar()
        btnIncluir.Enabled = True
        btnAlterar.Enabled = True
        btnExcluir.Enabled = True
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = True
    End Function

    ''' <summary>
    ''' Editing state: Salvar and Cancelar on, plus Pesquisar so the user can switch panels.
    ''' </summary>
    Function botoesSalvar()
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = True
        btnCancelar.Enabled = True
        btnPesquisar.Enabled = True
    End Function

    ''' <summary>
    ''' In both secondary-menu states btnPlano stays disabled; only BtnItens changes.
    ''' </summary>
    Sub MenuSecundario_Cadastro()
        Me.btnPlano.Enabled = False
        Me.BtnItens.Enabled = False
    End Sub

    Sub MenuSecundario_Liberado()
        Me.btnPlano.Enabled = False
        Me.BtnItens.Enabled = True
    End Sub

    Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)
    End Sub

    Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        edtflagincatu.Value = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
        ' The "/" in the format is the current culture's date separator; day and month are padded
        ' to two digits and the year has four.
        lbldatacadastro.Text = String.Format("{0:dd/MM/yyyy}", DateTime.Now)
    End Sub

    ''' <summary>
    ''' Fields keep their loaded values, so the save sends the record as edited with flag "A".
    ''' </summary>
    Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        edtflagincatu.Value = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' PopulaList reloads lstconta and selects 0 first; if the delete fails, ExcluiRegistro calls
    ''' MOSTRADADOS, which selects the record's account again.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        Me.PopulaList()
        edtflagincatu.Value = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            LimpaTela()
            DESABILITACAMPOS()
        End If
    End Sub

    ''' <summary>
    ''' validacampos leaves its outcome in Validacao.Result; -1 blocks the save and leaves the form
    ''' in editing state.
    ''' </summary>
    Sub btnSalvarClick(ByVal obj As Object, ByVal e As System.EventArgs)

        validacampos()
        If Validacao.Result <> -1 Then

            If GravaRegistro() Then
                ' botoesCadastro is overridden by BotoesMostrar two lines later, so the final
                ' state is that of a displayed record.
                botoesCadastro()
                DESABILITACAMPOS()
                BotoesMostrar()
                HabilitaBotoes()
            End If
        End If

    End Sub

    Sub btnPesquisarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        pesquisa()
    End Sub

    ''' <summary>
    ''' Toggles between the record panel and the search panel, using the button caption as the mode:
    ''' "Pesquisar" means the record panel is showing.
    ''' </summary>
    Sub pesquisa()

        If btnPesquisar.Text = "Pesquisar" Then

            btnPesquisar.Text = "Cadastro"
            pnlPesquisa.Visible = True
            pnlPlcCOnta.Visible = False
            btnIncluir.Enabled = False
            btnAlterar.Enabled = False
            btnExcluir.Enabled = False


            'desabilita todos os campos do formulário
            DESABILITACAMPOS()

            ' The account filter is refilled each time search mode is entered, resetting it to the
            ' "Todas" entry.
            populalistpesquisa()

        Else

            btnPesquisar.Text = "Pesquisar"

            pnlPesquisa.Visible = False
            pnlPlcCOnta.Visible = True

            ' A non-empty description is taken to mean a record is loaded, which decides whether
            ' the record buttons come back.
            If edtDescricao.Text <> "" Then

                BotoesMostrar()
                HabilitaBotoes()
            Else
                botoesCadastro()
            End If

        End If

    End Sub

    Sub btnCancelarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        LimpaTela()
        botoesCadastro()
        DESABILITACAMPOS()
    End Sub

    ''' <summary>
    ''' Returns True only when the procedure returns a row; on no row or an exception the Boolean
    ''' result keeps its default False and an alert is shown instead.
    ''' </summary>
    Function GravaRegistro() As Boolean

        RotinasDll.ExecSql("BANCO", "StpWebGravaPlanoContas", "StoredProcedure")
        RotinasDll.AddValue("@PlcCodigo", Validacao.nulo(RTrim(Me.lblPlcCodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@CBCCodigo", Validacao.nulo(RTrim(Me.lstconta.SelectedItem.Value), 0), SqlDbType.Int)
        ' The description falls back to a single space and the observations to an empty string, as
        ' written in the calls.
        RotinasDll.AddValue("@PlcDescricao", Validacao.nulo(RTrim(Me.edtDescricao.Text), " "), SqlDbType.Char)
        RotinasDll.AddValue("@PlcDiaVencimento", Validacao.nulo(RTrim(Me.edtdiavencimenento.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@PlcAno", Validacao.nulo(RTrim(Me.edtanovigencia.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MesIni", Validacao.nulo(RTrim(Me.lstmesini.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@MesFim", Validacao.nulo(RTrim(Me.lstmesfim.SelectedItem.Value), 0), SqlDbType.Int)
        RotinasDll.AddValue("@PlcObservacoes", Validacao.nulo(RTrim(Me.edtObservacoes.Text), ""), SqlDbType.VarChar)
        RotinasDll.AddValue("@FlagSituacao", Validacao.nulo(RTrim(Me.rdbFlagSituacao.SelectedItem.Value), "A"), SqlDbType.Char)
        ' Without a mode the save is sent as an insert ("I").
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(RTrim(Me.edtflagincatu.Value), "I"), SqlDbType.Char)

        RotinasDll.AddValue("@tmocodigo", Validacao.nulo(RTrim(Me.lsttipomovimento.SelectedItem.Value), 0), SqlDbType.Int)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            If dr.Read Then
                If Rtrim(Me.edtflagincatu.Value) = "I" Then
                    ' The returned "Codigo" becomes the current record code, so after an insert
                    ' the new record's code is what Excluir, Alterar and Itens use.
                    Me.lblPlcCodigo.Text = dr("Codigo")
                    Me.ClientScripts.ClientAlert("O Registro foi Incluído com sucesso!")
                Else
                    Me.lblPlcCodigo.Text = dr("Codigo")
                    Me.ClientScripts.ClientAlert("O Registro foi Alterado com sucesso!")
                End If
                GravaRegistro = True
            Else
                Me.ClientScripts.ClientAlert("Ocorreu um erro ao inserir o registro. Por favor inclua-o novamente!")
            End If
        Catch ex As Exception
            Me.ClientScripts.ClientAlert("ERRO INCLUSÃO/ALTERAÇÃO : " + ex.Message)
        End Try
        ' Runs after the Try block whether or not an exception was caught; closing a connection
        ' that is not open does nothing.
        RotinasDll.Comando.Connection.Close()
    End Function

    ''' <summary>
    ''' Returns True only when the procedure call raises no exception; with no current code it
    ''' alerts and returns False without calling the database.
    ''' </summary>
    Function ExcluiRegistro() As Boolean

        If (RTrim(Me.lblPlcCodigo.Text) <> "" And Not (Me.lblPlcCodigo.Text = "0")) Then

            RotinasDll.ExecSql("banco", "stpWebExcluiPlanoConta", "StoredProcedure")
            RotinasDll.AddValue("@plcCodigo", Me.lblPlcCodigo.Text, SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                ' The returned reader is never read; success is assumed whenever the call does not
                ' throw.
                RotinasDll.Comando.ExecuteReader()
                Me.ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True

            Catch ex As Exception
                Me.ClientScripts.ClientAlert("ERRO Exclusão : " + ex.Message)
                ' Reloads the record so the fields match what is still stored after the failed
                ' delete.
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()
        Else
            Me.ClientScripts.ClientAlert("Boleto não selecionado!")
        End If

    End Function

    ''' <summary>
    ''' Each list entry shows bank, branch and account descriptions joined with spaces, sorted by
    ''' bank, with the account code as value; the placeholder with value 0 is what validacampos
    ''' treats as "no account chosen".
    ''' </summary>
    Sub PopulaList()
        Me.RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", Me.lstconta, "desc", "codigo")
        Me.RotinasDll.InserirList(Me.lstconta, "Selecione uma opção", 0)
        Me.lstconta.SelectedValue = 0
    End Sub

    ''' <summary>
    ''' Loads the record whose code is in lblPlcCodigo into the form; setting SelectedValue to a
    ''' value not in a list throws, which the catch reports as an "ERRO EXIBIÇÃO" alert, so lstconta
    ''' must be filled first.
    ''' </summary>
    Sub MOSTRADADOS()

        If (RTrim(Me.lblPlcCodigo.Text) <> "" And RTrim(Me.lblPlcCodigo.Text) <> "0") Then

            RotinasDll.ExecSql("banco", "StpWebMostraPlanoContas", "StoredProcedure")
            RotinasDll.AddValue("@plcCodigo", Me.lblPlcCodigo.Text, SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader

                If dr.Read Then

                    ' Values are right-trimmed because the procedures take some values as Char
                    ' parameters, which may come back padded.
                    Me.lblPlcCodigo.Text = RTrim(dr("PlcCodigo"))
                    Me.lstconta.SelectedValue = RTrim(dr("CBCCodigo"))
                    Me.edtDescricao.Text = RTrim(dr("PlcDescricao"))
                    Me.edtdiavencimenento.Text = RTrim(dr("PlcDiaVencimento"))
                    Me.edtanovigencia.Text = RTrim(dr("PlcAno"))
                    Me.lstmesini.SelectedValue = RTrim(dr("MesIni"))
                    Me.lstmesfim.SelectedValue = RTrim(dr("MesFim"))
                    Me.edtObservacoes.Text = RTrim(dr("PlcObservacoes"))
                    Me.rdbFlagSituacao.SelectedValue = RTrim(dr("FlagSituacao"))
                    Me.lsttipomovimento.SelectedValue = RTrim(dr("tmocodigo"))
                Else

                    Me.ClientScripts.ClientAlert("Boleto do Aluno Não Encontrado")
                End If
            Catch ex As Exception
                Me.ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " + ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Disables the same ten controls that hABILITACAMPOS enables; keep the two lists in step when
    ''' adding a field.
    ''' </summary>
    Sub DESABILITACAMPOS()

        lblPlcCodigo.Enabled = False
        lstconta.Enabled = False
        edtDescricao.Enabled = False
        edtdiavencimenento.Enabled = False
        edtanovigencia.Enabled = False
        lstmesini.Enabled = False
        lstmesfim.Enabled = False
        edtObservacoes.Enabled = False
        rdbFlagSituacao.Enabled = False
        lsttipomovimento.Enabled = False

    End Sub

    Sub hABILITACAMPOS()

        lblPlcCodigo.Enabled = True
        lstconta.Enabled = True
        edtDescricao.Enabled = True
        edtdiavencimenento.Enabled = True
        edtanovigencia.Enabled = True
        lstmesini.Enabled = True
        lstmesfim.Enabled = True
        edtObservacoes.Enabled = True
        rdbFlagSituacao.Enabled = True
        lsttipomovimento.Enabled = True


    End Sub

    ''' <summary>
    ''' Resets the month range to 1 through 12 and situation to "A"; lblPlcCodigo and
    ''' lsttipomovimento keep their values.
    ''' </summary>
    Sub LimpaTela()

        lstconta.SelectedValue = 0
        edtDescricao.Text = ""
        edtdiavencimenento.Text = ""
        edtanovigencia.Text = ""
        lstmesini.SelectedValue = 1
        lstmesfim.SelectedValue = 12
        edtObservacoes.Text = ""
        Me.rdbFlagSituacao.SelectedValue = "A"

    End Sub

    ''' <summary>
    ''' Builds one message from all checks; observations are required here too.
    ''' </summary>
    Sub validacampos()
        Dim mensagem As String
        Dim aux As String

        aux = ""
        ' The string value is compared with the number 0 through VB conversion, so the placeholder
        ' "0" matches; aux stays empty in that case so the "nulo" rule flags Conta.
        If lstconta.SelectedItem.Value = 0 Then
            aux = ""
        Else
            aux = "certo"
        End If

        mensagem = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        Validacao.allvalidator(Me.edtDescricao.Text, "nulo", "Descricao / Nome do Plano de contas", "", mensagem)
        Validacao.allvalidator(Me.edtdiavencimenento.Text, "nulo", "Dia para Vencimento", "", mensagem)
        Validacao.allvalidator(Me.edtanovigencia.Text, "nulo", "Ano de Vigência", "", mensagem)
        Validacao.allvalidator(Me.edtObservacoes.Text, "nulo", "Observações", "", mensagem)
        ' The "finaliza" call must stay last; the earlier calls only add to mensagem.
        Validacao.allvalidator(aux, "nulo", "Conta", "finaliza", mensagem)

    End Sub

    Sub HabilitaBotoes()
        Me.BtnItens.Enabled = True
        Me.btnPlano.Enabled = False
    End Sub

    Sub DesabilitaBotoes()
        Me.BtnItens.Enabled = False
        Me.btnPlano.Enabled = False
    End Sub

    Sub populalistpesquisa()
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", Me.lstPesConta, "desc", "codigo")

        ' Adiciona o Elemento em Branco
        RotinasDll.InserirList(Me.lstPesConta, "Todas", 0)
        Me.lstPesConta.SelectedValue = 0
    End Sub

    ''' <summary>
    ''' Runs on a grid command: takes the code from the row's first cell, switches back to the
    ''' record panel with the caption reset to "Pesquisar", and loads the record read-only.
    ''' </summary>
    Sub RetornacLIENTE(ByVal source As Object, ByVal e As DataGridCommandEventArgs)
        btnpesquisar.Text = "Pesquisar"
        pnlPesquisa.Visible = False
        pnlPlcCOnta.Visible = True

        ' Appending a space before RTrim turns a missing cell text into "" rather than Nothing.
        lblPlcCodigo.Text = RTrim(e.Item.Cells(0).Text & " ")
        ' Refills lstconta before MOSTRADADOS so the record's account value exists in the list.
        PopulaList()
        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
        HabilitaBotoes()
    End Sub

    ''' <summary>
    ''' Searches only while the grid is visible; each filter goes through Validacao.nulo with the
    ''' fallback shown, e.g. months 1 and 12 and account and movement type 0.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Me.DgPesquisa.Visible = True Then

            RotinasDll.ExecSql("banco", "StpWebPesquisaPLanoConta", "StoredProcedure")
            RotinasDll.AddValue("@Descricao", Validacao.nulo(RTrim(Me.edtPesNomePlanoConta.Text), " "), SqlDbType.Char)
            RotinasDll.AddValue("@MesIni", Validacao.nulo(RTrim(Me.lstpesmesini.SelectedItem.Value), 1), SqlDbType.Int)
            RotinasDll.AddValue("@MesFim", Validacao.nulo(RTrim(Me.lstpesmesfim.SelectedItem.Value), 12), SqlDbType.Int)
            RotinasDll.AddValue("@Ano", Validacao.nulo(RTrim(Me.edtpesano.Text), 2006), SqlDbType.Int)
            RotinasDll.AddValue("@conta", Validacao.nulo(RTrim(Me.lstPesConta.SelectedItem.Value), 0), SqlDbType.Int)
            RotinasDll.AddValue("@Tipomov", Validacao.nulo(RTrim(Me.lstpestipomovimento.SelectedItem.Value), 0), SqlDbType.Int)

            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader

                'coleta as dados em uma estrutura de dados reader e faz a associação de campos do front-end
                Me.DgPesquisa.DataSource = dr
                ' Binding must happen before the connection is closed below, because the reader
                ' reads rows over the open connection.
                Me.DgPesquisa.DataBind()

            Catch ex As Exception
                Me.ClientScripts.ClientAlert(ex.Message)
                ' After a failed search the form buttons stay disabled until the mode is switched
                ' back; Pesquisar stays enabled to switch it.
                BotoesErro()
                btnPesquisar.Enabled = True
            End Try

            'fecha a conexão
            If RotinasDll.Comando.Connection.State = ConnectionState.Open Then RotinasDll.Comando.Connection.Close()
        End If

    End Sub

    ''' <summary>
    ''' Opens the item page for the current record; BtnItens is enabled only through HabilitaBotoes,
    ''' after a record is loaded or saved.
    ''' </summary>
    Private Sub BtnItens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnItens.Click
        Response.Redirect("planoconta_item.aspx?plccodigo=" + Me.lblPlcCodigo.Text)
    End Sub

End Class
