Public Class CadClassificacao
    Inherits System.Web.UI.Page

    'DECLARAÇÕES DE TODAS AS FUNÇÕES, TIPOS E OBJETOS UTILIZADOS NO SISTEMA
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Shared reader, reassigned by GravaRegistro, CarregaDbgrid and MOSTRADADOS each time they run
    ''' a query.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

    'OBJETOS UTILZADOS NO WEBFORM
    Public btnPesquisar As System.Web.UI.WebControls.Button
    Public btnIncluir As System.Web.UI.WebControls.Button
    Public btnExcluir As System.Web.UI.WebControls.Button
    Public btnAlterar As System.Web.UI.WebControls.Button
    Public btnSalvar As System.Web.UI.WebControls.Button
    Public btnCancelar As System.Web.UI.WebControls.Button

#Region " Código gerado pelo Web Form Designer "

    Private designerPlaceholderDeclaration As Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer essa chamada de método
        'Não a modifique com o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs only on the first request, so a button postback does not reload the grid or reset
        ' the buttons before its click handler runs.
        If Not (IsPostBack) Then
            CarregaDbgrid()
            botoesCadastro()
            DESABILITACAMPOS()
        End If

    End Sub

    '1) CRIAÇÃO DE FUNÇÕES DETERMINANDO SEU PRÓPRIO INDICE CADA UMA, RECEBENDO OBJ COMO PARAMETRO CASO SEJA NECESSÁRIO PARA COMP. BLOQUEIO
    Public Function ConvertFlag(ByVal flag)
        ' Only "F" or "f" gives False; any other value, including an empty string, gives True: "f"
        ' becomes "F" and gives False, while "X" gives True.
        If (UCase(flag) = "F") Then
            ConvertFlag = False
        Else
            ConvertFlag = True
        End If
    End Function

    '2) TODAS FUNÇÕES RELACIONADAS AO BLOQUEOS DE OBJETOS PARA INCLUSÃO, SALVAR, ALTERAR, ETC... UTILIZAM OBJ VARIANTE
    '                                   "EVENTOS DE NVGAÇÃO DE TELA"
    Public Function botoesCadastro()
        ' Idle state: no record selected, so only Include is enabled.
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = False
        btnCancelar.Enabled = False
        btnPesquisar.Enabled = False
    End Function

    ''' <summary>
    ''' Called when the grid fails to load; all six buttons are disabled.
    ''' </summary>
    Public Function BotoesErro()
        '* FUNÇÃO PARA BOTÕES SEM SELEÇÃO DE VALOR 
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
    ''' A record is shown read-only, so it can be edited or deleted or a new one started.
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
    ''' Edit state: only Save and Cancel are enabled until the edit ends.
    ''' </summary>
    Public Function botoesSalvar()
        '* FUNÇÃO PARA HABILTAR O SALVAR, DESABILITAR INCLUIR, EXCLUIR E ALTERAR
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnSalvar.Enabled = True
        btnCancelar.Enabled = True
        btnPesquisar.Enabled = False
    End Function

    '6) NESTA SEÇÃO TODAS AS FUNÇÕES VOLTADAS PARA EVENTOS DE BOTÕES DE AÇÃO DO MENU EM ESPECIAL
    Public Sub gotosair(ByVal obj As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub btnIncluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' The "I" flag tells GravaRegistro to copy the returned code back. LimpaTela then empties
        ' lblClsCodigo, so the save does not target an existing record.
        edtflagincatu.Text = "I"
        hABILITACAMPOS()
        botoesSalvar()
        LimpaTela()
    End Sub

    Public Sub btnAlterarClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' "A" keeps the selected code in lblClsCodigo, so the save updates that record.
        edtflagincatu.Text = "A"
        botoesSalvar()
        hABILITACAMPOS()
    End Sub

    Public Sub btnExcluirClick(ByVal obj As Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        ' The flag is cleared first. On success the grid is reloaded and the screen cleared; on
        ' failure ExcluiRegistro reloads the description instead.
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

        ' Saves only when validacampos leaves Result other than -1. If the write fails nothing is
        ' reset, so the screen stays in edit mode for another try.
        If (Validacao.Result <> -1) Then
            If GravaRegistro() Then
                CarregaDbgrid()
                botoesCadastro()
                LimpaTela()
                DESABILITACAMPOS()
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

    '7) NESTA SEÇÃO TODAS AS ROTINAS COM ACESSO AO BD

    Public Function GravaRegistro() As Boolean
        ' One procedure handles both insert and update, chosen by @FlagIncAtu. The function
        ' returns False unless the procedure returns a row.
        RotinasDll.ExecSql("BANCO", "stpWebGravaClassificacao", "StoredProcedure")
        '*Cadastro
        RotinasDll.AddValue("@ClsCodigo", Validacao.nulo(RTrim(lblClsCodigo.Text), 0), SqlDbType.Int)
        RotinasDll.AddValue("@ClsDescricao", Validacao.nulo(edtClsDescricao.Text, ""), SqlDbType.Char)
        RotinasDll.AddValue("@FlagIncAtu", Validacao.nulo(edtflagincatu.Text, ""), SqlDbType.Char)

        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader
            ' For an insert, the row's Codigo column goes into lblClsCodigo, although
            ' btnSalvarClick clears it again with LimpaTela after a successful save.
            If dr.Read() Then
                If RTrim(edtflagincatu.Text) = "I" Then
                    lblClsCodigo.Text = dr("Codigo")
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
        ' Reached after either branch of the Try, so the connection is closed after errors too.
        RotinasDll.Comando.Connection.Close()
    End Function

    Public Function ExcluiRegistro() As Boolean
        ' An empty or "0" code means no record is selected, and no procedure is called.
        If Not (RTrim(lblClsCodigo.Text) = "") And Not (lblClsCodigo.Text = "0") Then
            RotinasDll.ExecSql("banco", "stpWebExcluiClassificacao", "StoredProcedure")
            '*Cadastro
            RotinasDll.AddValue("@ClsCodigo", lblClsCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                ' No rows are read; success is assumed when no exception is thrown.
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO Exclusão : " & ex.Message)
                MOSTRADADOS()
            End Try
            RotinasDll.Comando.Connection.Close()

        Else
            ClientScripts.ClientAlert("Classificação não selecionada!")
        End If
    End Function

    Public Sub CarregaDbgrid()
        ' The query runs only when the grid is visible. The reader is bound directly, so DataBind
        ' must finish before the connection closes.
        If (DgPesquisa.Visible = True) Then
            RotinasDll.ExecSql("banco", "StpWebMostraClassificacaoDataGrid", "StoredProcedure")
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                DgPesquisa.DataSource = dr
                DgPesquisa.DataBind()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
            End Try
            ' The state is checked because Open itself may be what failed inside the Try.
            If (RotinasDll.Comando.Connection.State = ConnectionState.Open) Then
                RotinasDll.Comando.Connection.Close()
            End If
        End If
    End Sub

    Public Sub RetornacLIENTE(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        lblstatus.Text = ""
        ' The first grid column must hold the code; appending " " and then trimming turns the cell
        ' text into a trimmed string.
        lblClsCodigo.Text = RTrim(e.Item.Cells.Item(0).Text() & " ")

        MOSTRADADOS()
        BotoesMostrar()
        DESABILITACAMPOS()
    End Sub

    Public Sub MOSTRADADOS()
        If Not (RTrim(lblClsCodigo.Text) = "") And Not (RTrim(lblClsCodigo.Text) = "0") Then
            RotinasDll.ExecSql("banco", "StpWebMostraClassificacao", "StoredProcedure")
            'AddValue adiciona um parametro
            RotinasDll.AddValue("@ClsCodigo", lblClsCodigo.Text, SqlDbType.Int)
            Try
                RotinasDll.Comando.Connection.Open()
                dr = RotinasDll.Comando.ExecuteReader
                If dr.Read Then
                    ' Concatenating " " turns a null description into a string before RTrim, so a
                    ' null shows as empty.
                    edtClsDescricao.Text = RTrim(dr("ClsDescricao") & " ")
                Else
                    ClientScripts.ClientAlert("Classificação Não Encontrada")
                End If
            Catch ex As Exception
                ClientScripts.ClientAlert("ERRO EXIBIÇÃO : " & ex.Message)
            End Try
            RotinasDll.Comando.Connection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only the description is locked; the code is a label and cannot be edited.
    ''' </summary>
    Public Sub DESABILITACAMPOS()
        edtClsDescricao.Enabled = False
    End Sub

    Public Sub hABILITACAMPOS()
        edtClsDescricao.Enabled = True
    End Sub

    Public Sub LimpaTela()
        edtClsDescricao.Text = ""
        lblClsCodigo.Text = ""
    End Sub

    Public Sub validacampos()
        Dim Mensagem As String = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"

        ' Checks the description with the "nulo" rule, with "Classificação" as the field name for
        ' Mensagem. btnSalvarClick reads the outcome from Validacao.Result, so this call must come
        ' first.
        Validacao.allvalidator(edtClsDescricao.Text, "nulo", "Classificação", "finaliza", Mensagem)

    End Sub

End Class
