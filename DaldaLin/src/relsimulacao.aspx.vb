' Produces a downloadable simulated-statement report for one bank account, month and year. On the
' first request Page_Load fills the account list through PopulaList. A click on btnImprimir runs
' Imprimir, which loads the Crystal report file, adds the three filter values as parameters and
' logs on with connection settings read from AppSettings. It then replaces the whole response with
' the exported report file.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports
Imports System.Drawing.Printing
Imports System.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class relsimulacao
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The report path is RelPath from the configuration followed by the fixed file name, built
    ''' when the page object is created.
    ''' </summary>
    Public Documento As String = System.Configuration.ConfigurationSettings.AppSettings("RelPath") & "\RelExtratoSimulado.RPT"
    Public Servidor As String = System.Configuration.ConfigurationSettings.AppSettings("RelServer")
    Public Usuario As String = System.Configuration.ConfigurationSettings.AppSettings("usuario")
    Public Banco As String = System.Configuration.ConfigurationSettings.AppSettings("RelDataBase")
    Public Senha As String = System.Configuration.ConfigurationSettings.AppSettings("senha")
    Public Empresa As String = System.Configuration.ConfigurationSettings.AppSettings("Empresa")
    Public DadosEmpresa As String = "EXEMPLO"
    ''' <summary>
    ''' Passed as the last argument of logonnew in Imprimir.
    ''' </summary>
    Public Device As String = "stpwebrelSimulacao"
    Public CrystalExport As New CrystalExport
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    Public dr As SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

#Region " Código gerado pelo Web Form Designer "

    'Chamada exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblstatus As System.Web.UI.WebControls.Label
    Protected WithEvents edtflagincatu As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPesqCliCpfCnpj As System.Web.UI.WebControls.Label
    Protected WithEvents lblPesqCliCodigo As System.Web.UI.WebControls.Label
    Protected WithEvents btnImprimir As System.Web.UI.WebControls.Button
    Protected WithEvents lstTipoExportacao As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTipoExportacao As System.Web.UI.WebControls.Label
    Protected WithEvents lblPesquisaCliente As System.Web.UI.WebControls.Label
    Protected WithEvents lstconta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents edtano As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstmes As System.Web.UI.WebControls.DropDownList

    'OBSERVAÇÃO: a declaração do procedimento a seguir é exigida pelo Web Form Designer
    'Não é possível modificá-lo usando o editor de código.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O método a seguir é exigido pelo Web Form Designer
        'Não modifique-o usando o editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The list is filled only on the first request. Filling it again on a postback would reset it
    ''' to the placeholder before the click handler reads the chosen account.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not IsPostBack Then
            PopulaList()
        End If
    End Sub
    ''' <summary>
    ''' Only "F" in either case gives False. Any other value, empty text included, gives True.
    ''' </summary>
    Function ConvertFlag(ByVal flag) As Object
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Each entry's text joins the bank, agency and account descriptions with spaces, so "A", "B"
    ''' and "C" show as "A B C". The value is the account code, and entries are sorted by bank
    ''' description.
    ''' </summary>
    Sub PopulaList()
        '********Populando lista Contabanco **********
        Dim varconta As String = "select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ," & _
                                 "'codigo' = cb.cbccodigo" & _
                                 " from contabanco cb, agencia ag, banco bc, tipocontabanco tcb" & _
                                 " where cb.agecodigo = ag.agecodigo" & _
                                 " and cb.tcocodigo = tcb.tcocodigo" & _
                                 " and ag.bcncodigo = bc.bcncodigo" & _
                                 " order by bc.bcndescricao"
        RotinasDll.ShowList(varconta, "banco", lstconta, "desc", "codigo")
        ' The placeholder goes in at position 0, ahead of the accounts, and the list is then set
        ' to value 0.
        RotinasDll.InserirList(lstconta, "Selecione uma opção", 0)
        lstconta.SelectedValue = 0
        '********Populando lista Contabanco **********
    End Sub
    Sub DESABILITACAMPOS()
    End Sub
    Sub hABILITACAMPOS()
    End Sub
    Sub LimpaTela()

    End Sub
    Sub validacampos()
    End Sub
    Sub Imprimir()
        CrystalExport.objCrystalReportDocument.Load(Documento)
        ' Month, year and account are each passed through Validacao.nulo with the fallbacks "1",
        ' "2007" and 0.
        CrystalExport.addparameter("@mesachegar", Validacao.nulo(lstmes.SelectedItem.Value, "1"))
        CrystalExport.addparameter("@anoachegar", Validacao.nulo(edtano.Text, "2007"))
        CrystalExport.addparameter("@cbccodigo", Validacao.nulo(lstconta.SelectedItem.Value, 0))
        CrystalExport.logonnew(Servidor, Banco, Usuario, Senha, Device)
        ' Content and headers are cleared so that the report file is the only thing sent to the
        ' client.
        Response.ClearContent()
        Response.ClearHeaders()
        Response.ContentType = CrystalExport.relacionar(lstTipoExportacao.SelectedItem.Value)
        ' The selected export value is appended straight after "relatorio" to form the download
        ' name.
        Response.AddHeader("content-disposition", "attachment; filename = relatorio" & lstTipoExportacao.SelectedItem.Value)
        ' The export is created only after the content type and headers are set, and the returned
        ' file path is streamed to the client.
        Response.WriteFile(CrystalExport.CreateReport("TEMP", lstTipoExportacao.SelectedItem.Value, "PDF"))
        Response.Flush()
        ' Closing the response ends the request once the file has been flushed.
        Response.Close()
    End Sub

    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub
End Class
