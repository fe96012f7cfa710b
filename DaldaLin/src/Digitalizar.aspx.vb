Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports Microsoft.VisualBasic
''' <summary>
''' Lets the user attach uploaded files to one movement, identified by the movcodigo query value. It
''' lists the movement's attachments in a grid and adds, re-describes or deletes them, with the
''' user's place kept in hidden boxes between postbacks. edtflagincatu holds the mode, edtMovcodigo
''' the movement and lblimgcodigo the selected attachment's code. Every database step goes through
''' the shared RotinasDll command: ExecSql first prepares it, then AddValue calls fill its
''' parameters, then the connection is opened and the command run. Adding an attachment writes the
''' database row first and then saves the file into a folder for that movement under the configured
''' CaminhoDigitalizacao path.
''' </summary>
Public Class Digitalizar
    Inherits System.Web.UI.Page
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    ''' <summary>
    ''' Reader shared by btnArmazenar_Click and GravaRegistro, and reassigned on each query run.
    ''' </summary>
    Public dr As SqlClient.SqlDataReader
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
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents DgConsulta As System.Web.UI.WebControls.DataGrid
    Protected WithEvents ImgPreview As System.Web.UI.WebControls.Image
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents btnArmazenar As System.Web.UI.WebControls.Button
    Protected WithEvents PnlAlterar As System.Web.UI.WebControls.Panel
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents PanelArmazenar As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Code of the attachment being worked on. ExcluiRegistro treats empty or "0" as no selection,
    ''' and GravaRegistro replaces it with the Codigo the procedure returns.
    ''' </summary>
    Protected WithEvents lblimgcodigo As System.Web.UI.WebControls.Label
    Protected WithEvents lblpronome As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents filUpload As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents edtOpeCaminho As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtExtensao As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtPathPreview As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtprocodigo As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textbox2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtVarmSecCod As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtdescricao As System.Web.UI.WebControls.TextBox
    Protected WithEvents edtMovcodigo As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Page the back button returns to, chosen on first load from the origem query value.
    ''' </summary>
    Protected WithEvents edtcaminhovoltar As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnvoltar As System.Web.UI.WebControls.Button
    Protected WithEvents btndigitalizar As System.Web.UI.WebControls.Button
    Protected WithEvents pnlimagem As System.Web.UI.WebControls.Panel


#Region " Código gerado pelo Web Form Designer "

    '		A chamada requerida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'NÃO REMOVER.
        'Coloque aqui o código do usuário para inicializar a página.
        InitializeComponent()
    End Sub

#End Region

    '*********************** MENUS **********************************     

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Setup runs only on the first request, and later postbacks keep the control state it
        ' sets. Without a movcodigo there is nothing to attach to, so every toolbar button is
        ' disabled.
        If Not IsPostBack Then
            MenuSecundario_Cadastro()
            webforms.DisableFields(Me)
            btnSalvar.Enabled = False
            If Request.QueryString("movcodigo") <> "" Then
                edtMovcodigo.Text = Request.QueryString("movcodigo")
                CarregaDbgrid()
                botoesCadastro()
                MenuSecundario_Liberado()
                lblstatus.Text = "Liberado para Inclusão ::"
                edtflagincatu.Text = "I"
                webforms.EnabledFields(Me)
                ImgPreview.Visible = False
                ' Only origem "1" returns to cadareceber.aspx; any other value, or none, returns
                ' to cadapagar.aspx.
                If Request.QueryString("origem") = "1" Then
                    edtcaminhovoltar.Text = "cadareceber.aspx"
                Else
                    edtcaminhovoltar.Text = "cadapagar.aspx"
                End If
            Else
                ClientScripts.ClientAlert("Não existe Nada Vinculado")
                BotoesErro()
                MenuSecundario_Liberado()
            End If

        End If
        ' Runs on every request, so btnSalvar is never shown and saving goes only through
        ' btnArmazenar. The delete confirmation is attached again each time for the same reason.
        btnSalvar.Visible = False
        ClientScripts.ConfirmarExclusao(btnExcluir, "CONFIRMA EXCLUSÃO DO REGISTRO ?")
    End Sub
    ''' <summary>
    ''' Of the two secondary-menu states, this one enables only the back button; btndigitalizar is
    ''' disabled in both.
    ''' </summary>
    Sub MenuSecundario_Liberado()
        btnvoltar.Enabled = True
        btndigitalizar.Enabled = False
    End Sub
    Sub MenuSecundario_Cadastro()
        btnvoltar.Enabled = False
        btndigitalizar.Enabled = False
    End Sub
    ''' <summary>
    ''' Clearing lblimgcodigo through LimpaTela makes the next GravaRegistro send code 0 as a new
    ''' record.
    ''' </summary>
    Sub btnIncluirClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = "|Modo Inclusão|"
        edtflagincatu.Text = "I"
        botoesSalvar()
        LimpaTela()
        webforms.EnabledFields(Me)
        MenuSecundario_Cadastro()
        pnlimagem.Visible = True
        PnlAlterar.Visible = True
        btnArmazenar.Visible = True
    End Sub
    Sub btnAlterarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        habilitar_alteracao()
    End Sub
    ''' <summary>
    ''' Alteration mode hides the upload panel, so only the description of the selected attachment
    ''' can change.
    ''' </summary>
    Sub habilitar_alteracao()
        lblstatus.Text = ""
        edtflagincatu.Text = "A"
        botoesSalvar()
        webforms.EnabledFields(Me)
        MenuSecundario_Cadastro()
        pnlimagem.Visible = False
        PanelArmazenar.Visible = True
        btnArmazenar.Visible = True
    End Sub
    ''' <summary>
    ''' The grid is reloaded and the screen cleared only when ExcluiRegistro reports that it deleted
    ''' something.
    ''' </summary>
    Sub btnExcluirClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        edtflagincatu.Text = ""
        botoesCadastro()
        If ExcluiRegistro() Then
            CarregaDbgrid()
            LimpaTela()
            webforms.DisableFields(Me)
            MenuSecundario_Liberado()
            ImgPreview.Visible = False     
        End If
    End Sub
    Sub btnSalvarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)

    End Sub
    Sub btnPesquisarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        btnPesquisar.Enabled = False
    End Sub
    ''' <summary>
    ''' Leaves any mode by reloading the grid from the database and disabling the fields, without
    ''' saving.
    ''' </summary>
    Sub btnCancelarClick(ByVal obj As System.Object, ByVal e As System.EventArgs)
        lblstatus.Text = ""
        botoesCadastro()
        webforms.DisableFields(Me)
        MenuSecundario_Liberado()

        CarregaDbgrid()
        DgConsulta.Enabled = True
    End Sub
    Sub gotosair(ByVal obj As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Principal.aspx")
    End Sub
    ''' <summary>
    ''' Case-insensitive: "F" or "f" gives False, and every other value, including an empty one,
    ''' gives True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        Select Case UCase(flag)
            Case "F"
                Return False
            Case Else
                Return True
        End Select
    End Function

#Region "Botões dos forms"
    ''' <summary>
    ''' Each button helper in this region sets all five toolbar buttons, and btnPesquisar is
    ''' disabled in all of them. botoesCadastro leaves only Incluir on. BotoesErro and BotoesAlterar
    ''' turn all five off. BotoesMostrar turns on Incluir, Alterar and Excluir. botoesSalvar leaves
    ''' only Cancelar on.
    ''' </summary>
    Function botoesCadastro()
        btnPesquisar.Enabled = False
        btnIncluir.Enabled = True
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnCancelar.Enabled = False
    End Function

    Function BotoesErro()
        btnPesquisar.Enabled = False
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnCancelar.Enabled = False
    End Function

    Function BotoesAlterar()
        btnPesquisar.Enabled = False
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnCancelar.Enabled = False
    End Function

    Function BotoesMostrar()
        btnPesquisar.Enabled = False
        btnIncluir.Enabled = True
        btnAlterar.Enabled = True
        btnExcluir.Enabled = True
        btnCancelar.Enabled = False
    End Function

    Function botoesSalvar()
        btnPesquisar.Enabled = False
        btnIncluir.Enabled = False
        btnAlterar.Enabled = False
        btnExcluir.Enabled = False
        btnCancelar.Enabled = True
    End Function

#End Region

#Region "Validações de Campo - Funcoes dos Dados - Funcoes da DbgFapagar"
    ''' <summary>
    ''' Collects messages for an empty description and an empty file path. The second call passes
    ''' "finaliza", and the caller reads the outcome from Validacao.Result, where -1 means the check
    ''' failed.
    ''' </summary>
    Sub ValidaCampos()

        Dim msg As String
        msg = "Atenção! Verifique o(s) seguinte(s) campo(s): \n"
        Validacao.allvalidator(edtdescricao.Text, "nulo", "Descricao", "", msg)
        Validacao.allvalidator(edtOpeCaminho.Text, "nulo", "Imagem deve ser informado E Conter Apenas Caracters Válidos !(sem acentos...)", "finaliza", msg)
    End Sub
#End Region

#Region "Processamento de dados de BOTÕES BD"

    ''' <summary>
    ''' When validation passes, inclusion uploads a file and alteration only re-saves the record.
    ''' When validation fails, alteration mode may still save, provided a description is present.
    ''' </summary>
    Private Sub btnArmazenar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArmazenar.Click
        ValidaCampos()
        If Validacao.Result <> -1 Then
            'Grava Registro 
            If UCase(edtflagincatu.Text) = "I" Then

                ' Mid from position 2 drops the leading dot. For example, "C:\docs\nota.PDF" gives
                ' ".PDF" and then "PDF"; a file without an extension gives "".
                edtExtensao.Text = Mid(System.IO.Path.GetExtension(filUpload.Value), 2)
                ' Case-insensitive list of nine accepted extensions: five image types plus DOC,
                ' XLS, TXT and PDF.
                If UCase(edtExtensao.Text) = "JPG" Or UCase(edtExtensao.Text) = "GIF" Or UCase(edtExtensao.Text) = "PNG" Or UCase(edtExtensao.Text) = "CDR" Or UCase(edtExtensao.Text) = "BMP" Or UCase(edtExtensao.Text) = "DOC" Or UCase(edtExtensao.Text) = "XLS" Or UCase(edtExtensao.Text) = "TXT" Or UCase(edtExtensao.Text) = "PDF" Then
                    Response.Buffer = True
                    Dim PastaMovimento, CaminhoPasta
                    ' The movement code is trimmed and upper-cased to build the folder path. For
                    ' example, " 12 " gives the configured root plus "12\".
                    PastaMovimento = UCase(LTrim(RTrim(edtMovcodigo.Text)))
                    CaminhoPasta = RTrim(LTrim(ConfigurationSettings.AppSettings("CaminhoDigitalizacao") & PastaMovimento & "\"))

                    'Rotina para verificar se o diretorio referente a chave-movcodigo existe. 
                    'Nao existindo eh criado
                    RotinasDll.ExecSql("banco", "select count(*) as 'contador' from movimentoimagem where movcodigo = @movcodigo", "text")
                    RotinasDll.AddValue("@movcodigo", UCase(LTrim(RTrim(edtMovcodigo.Text))), SqlDbType.Int)
                    Try
                        RotinasDll.Comando.Connection.Open()
                        dr = RotinasDll.Comando.ExecuteReader()
                        If dr.Read Then
                            If RTrim(dr("contador")) = 0 Then
                                MkDir(CaminhoPasta)
                            End If
                        End If
                    Catch ex As Exception
                        ClientScripts.ClientAlert("ERRO Ao Criar Diretorio : " & ex.Message)
                    End Try
                    ' Closed outside the Try so the connection is released whether or not the
                    ' check failed.
                    RotinasDll.Comando.Connection.Close()

                    ' Emptied so GravaRegistro sends 0 and the procedure treats the save as a new
                    ' record.
                    lblimgcodigo.Text = ""
                    ' The row is written before the file. If saving the file throws, the Catch
                    ' calls ExcluiRegistro, which uses the code GravaRegistro just stored, to
                    ' remove that row.
                    If GravaRegistro() <> False Then
                        Try
                            Dim upFile As HttpPostedFile
                            If Not IsNothing(filUpload.PostedFile) Then
                                Dim info As New System.IO.FileInfo(filUpload.PostedFile.FileName)
                                ' The file keeps only the name part of the client's file name and
                                ' lands in the movement's folder.
                                Dim SaveLocation As String = CaminhoPasta & info.Name
                                upFile = filUpload.PostedFile
                                upFile.SaveAs(SaveLocation)
                                lblstatus.Text = "Arquivo " & edtOpeCaminho.Text & " Salvo com sucesso !!!"
                                ClientScripts.ClientAlert("Arquivo " & edtOpeCaminho.Text & " Salvo com sucesso !!!")

                                ' The preview choice reads the last three characters of
                                ' edtOpeCaminho rather than edtExtensao. DOC, XLS, TXT and PDF
                                ' files, like any other non-image, show the configured
                                ' imgAvisoGrande image instead.
                                If UCase(Right(RTrim(edtOpeCaminho.Text), 3)) = "JPG" Or UCase(Right(RTrim(edtOpeCaminho.Text), 3)) = "PNG" Or UCase(Right(RTrim(edtOpeCaminho.Text), 3)) = "CDR" Or UCase(Right(RTrim(edtOpeCaminho.Text), 3)) = "BMP" Or UCase(Right(RTrim(edtOpeCaminho.Text), 3)) = "GIF" Then
                                    ImgPreview.ImageUrl = ConfigurationSettings.AppSettings("CaminhoVirtualDigitalizacao") & UCase(LTrim(RTrim(edtMovcodigo.Text))) & "/" & edtOpeCaminho.Text
                                Else
                                    ImgPreview.ImageUrl = ConfigurationSettings.AppSettings("CaminhoVirtualDigitalizacao") & ConfigurationSettings.AppSettings("imgAvisoGrande")
                                End If
                                ImgPreview.Visible = True
                                ' The preview path uses forward slashes under the virtual root,
                                ' while the physical save path above uses backslashes.
                                edtPathPreview.Text = ConfigurationSettings.AppSettings("CaminhoVirtualDigitalizacao") & UCase(LTrim(RTrim(edtMovcodigo.Text))) & "/" & edtOpeCaminho.Text
                                BotoesMostrar()
                                webforms.DisableFields(Me)
                                MenuSecundario_Liberado()
                            Else
                                lblstatus.Text = "Selecione um arquivo!"
                            End If
                        Catch ex As Exception
                            lblstatus.Text = "Há erros!. " & ex.Message
                            ExcluiRegistro()
                        End Try
                        If Err.Number <> 0 Then ClientScripts.ClientAlert("Erro no Upload :: " & Err.Description)
                    Else
                        ClientScripts.ClientAlert("|Erro Ao Salvar - GravaRegistro () - Registro Não Gravado  |")
                        ExcluiRegistro()
                    End If
                Else
                    ClientScripts.ClientAlert("Arquivo selecionado ( " & edtOpeCaminho.Text & " ) inválido ! Não é uma imagem ou documento (.doc,.xls,.txt,.pdf), por favor selecione outro Arquivo !!")
                    ImgPreview.Visible = False
                End If
            Else
                ' Non-inclusion with valid fields is an alteration, which re-saves the record
                ' without touching the file.
                If GravaRegistro() <> False Then
                    BotoesMostrar()
                    webforms.DisableFields(Me)
                    MenuSecundario_Liberado()
                    ClientScripts.ClientAlert("Alterações realizadas com sucesso !!!")
                Else
                    ClientScripts.ClientAlert("Ocorreu algum erro ao tentar ALTERAR o registro , por favor tente novamente !!!")
                End If
            End If
        Else
            ' In alteration mode the file is not replaced, so a description alone is enough to
            ' save.
            If UCase(edtflagincatu.Text) = "A" Then
                If RTrim(edtdescricao.Text) <> "" Then
                    If GravaRegistro() <> False Then
                        BotoesMostrar()
                        webforms.DisableFields(Me)
                        MenuSecundario_Liberado()
                        ClientScripts.ClientAlert("Alterações realizadas com sucesso !!!")
                    Else
                        ClientScripts.ClientAlert("Ocorreu algum erro ao tentar ALTERAR o registro , por favor tente novamente !!!")
                    End If
                Else
                    ClientScripts.ClientAlert("Preencha ao menos a Descrição !!!")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends the mode, the attachment code (0 when empty), a path of movcodigo plus "/" plus file
    ''' name, the description and the movement code to the save procedure. For example, "12" and
    ''' "nota.pdf" give "12/nota.pdf". When the procedure returns a row, the grid is refreshed, the
    ''' returned Codigo goes into lblimgcodigo, and the function returns True. An exception shows an
    ''' alert and returns False.
    ''' </summary>
    Function GravaRegistro()
        Dim movpath
        movpath = edtMovcodigo.Text & "/" & Validacao.nulo(edtOpeCaminho.Text, " ")
        RotinasDll.ExecSql("banco", "stpWebGravaMovimentoImagem", "StoredProcedure")
        RotinasDll.AddValue("@FlagIncAtu", edtflagincatu.Text, SqlDbType.Char)
        RotinasDll.AddValue("@IMovCodigo", Validacao.nulo(lblimgcodigo.Text, 0), SqlDbType.Int)
        RotinasDll.AddValue("@ImovPath", movpath, SqlDbType.Char)
        RotinasDll.AddValue("@ImovDescricao", Validacao.nulo(edtdescricao.Text, " "), SqlDbType.Char)
        RotinasDll.AddValue("@movCodigo", edtMovcodigo.Text, SqlDbType.Int)
        Dim conexao As SqlConnection = RotinasDll.Comando.Connection
        Try
            RotinasDll.Comando.Connection.Open()
            dr = RotinasDll.Comando.ExecuteReader()
            If dr.Read Then
                CarregaDbgrid()
                lblimgcodigo.Text = RTrim(LTrim(Validacao.nulo(dr("Codigo"), "0")))
                Return True
            End If
        Catch ex As Exception
            ClientScripts.ClientAlert("Erro 004: " & ex.Message)
            Return False
        Finally
            ' Finally closes the connection on both the success return and the error return.
            conexao.Close()
        End Try
        RotinasDll.Comando.Connection.Close()

    End Function
    ''' <summary>
    ''' Runs only when an attachment code is set. Otherwise it shows an alert and returns the
    ''' default False, and it returns True only after the delete procedure has run without an
    ''' exception.
    ''' </summary>
    Function ExcluiRegistro() As Boolean
        If lblimgcodigo.Text <> "" And lblimgcodigo.Text <> "0" Then
            RotinasDll.ExecSql("banco", "STPWEBEXCLUIMovimentoIMAGEM", "StoredProcedure")
            RotinasDll.AddValue("@ImovCodigo", lblimgcodigo.Text, SqlDbType.Int)
            ' The second parameter is a quoted text holding the file's full physical path. The
            ' path is built from the configured root, the trimmed upper-cased movement code and
            ' the file-name part of edtOpeCaminho, with any double quotes removed first.
            RotinasDll.AddValue("@Parametro", "del """ & Replace(ConfigurationSettings.AppSettings("CaminhoDigitalizacao") & UCase(LTrim(RTrim(edtMovcodigo.Text))) & "\" & System.IO.Path.GetFileName(edtOpeCaminho.Text), """", "") & """", SqlDbType.Char)
            Try
                RotinasDll.Comando.Connection.Open()
                RotinasDll.Comando.ExecuteReader()
                ClientScripts.ClientAlert("O Registro foi Excluído com sucesso!")
                ExcluiRegistro = True
                RotinasDll.Comando.Connection.Close()
            Catch ex As Exception
                ClientScripts.ClientAlert(ex.Message)
                BotoesErro()
                RotinasDll.Comando.Connection.Close()
            End Try
        Else
            ClientScripts.ClientAlert("Registro não selecionado!")
        End If
    End Function
    ''' <summary>
    ''' Binds the procedure's reader straight to the grid, so the connection must stay open until
    ''' DataBind finishes. On failure the toolbar is disabled.
    ''' </summary>
    Sub CarregaDbgrid()
        RotinasDll.ExecSql("banco", "StpWebMostraMovImagemDataGrid", "StoredProcedure")
        RotinasDll.AddValue("@movcodigo", edtMovcodigo.Text, SqlDbType.Int)
        Try
            RotinasDll.Comando.Connection.Open()
            DgConsulta.DataSource = RotinasDll.Comando.ExecuteReader()
            DgConsulta.DataBind()
            RotinasDll.Comando.Connection.Close()
        Catch ex As Exception
            ClientScripts.ClientAlert(ex.Message)
            BotoesErro()
            RotinasDll.Comando.Connection.Close()
        End Try
    End Sub
    
    ''' <summary>
    ''' Clears only the selection and the description; the file path and preview are left as they
    ''' were.
    ''' </summary>
    Sub LimpaTela()

        lblimgcodigo.Text = ""
        edtdescricao.Text = ""

    End Sub
#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Passes the movement code back so the calling page can reopen the same movement.
    ''' </summary>
    Private Sub btnvoltar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvoltar.Click
        Response.Redirect(edtcaminhovoltar.Text & "?movcodigo=" & edtMovcodigo.Text)
    End Sub

    ''' <summary>
    ''' Grid cells are read by position. Cell 0 feeds the status text, cell 1 is the stored path,
    ''' cell 2 is the attachment code, cell 3 is the description and cell 4 is the extension. A
    ''' shift in the grid's columns changes what is loaded.
    ''' </summary>
    Private Sub DgConsulta_ItemCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DgConsulta.ItemCommand

        
        edtOpeCaminho.Text = RTrim(LTrim(e.Item.Cells(1).Text))
        lblimgcodigo.Text = e.Item.Cells(2).Text
        edtdescricao.Text = RTrim(LTrim(e.Item.Cells(3).Text))
        ' Only JPG, PNG, CDR, BMP and GIF are previewed directly; other types show the configured
        ' notice image.
        If UCase(RTrim(LTrim(e.Item.Cells(4).Text))) = "JPG" Or UCase(RTrim(LTrim(e.Item.Cells(4).Text))) = "PNG" Or UCase(RTrim(LTrim(e.Item.Cells(4).Text))) = "CDR" Or UCase(RTrim(LTrim(e.Item.Cells(4).Text))) = "BMP" Or UCase(RTrim(LTrim(e.Item.Cells(4).Text))) = "GIF" Then
            ImgPreview.ImageUrl = ConfigurationSettings.AppSettings("CaminhoVirtualDigitalizacao") & RTrim(LTrim(e.Item.Cells(1).Text))
        Else
            ImgPreview.ImageUrl = ConfigurationSettings.AppSettings("CaminhoVirtualDigitalizacao") & ConfigurationSettings.AppSettings("imgAvisoGrande")
        End If
        ImgPreview.Visible = True
        edtPathPreview.Text = ConfigurationSettings.AppSettings("CaminhoVirtualDigitalizacao") & RTrim(LTrim(e.Item.Cells(1).Text))
        lblstatus.Text = "Preview -" & RTrim(LTrim(e.Item.Cells(0).Text)) & " - " & RTrim(LTrim(e.Item.Cells(1).Text) & " | Clique na Imagem para ampliar !")
        ' Hides the upload panel and leaves btnArmazenar visible, so a selected row can be saved
        ' again without uploading a new file.
        pnlimagem.Visible = False
        btnArmazenar.Visible = True
        PanelArmazenar.Visible = True
        BotoesMostrar()

    End Sub
End Class
