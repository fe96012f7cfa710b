' Builds a downloadable report from the report file in Documento, filtered by month, year, bank
' account and movement type chosen on the page. On the first request Page_Load fills the account
' list from the database. A click on the print button posts back and runs Imprimir, which loads
' the report, adds the four parameters and logs on with the configured server, database and
' credentials. It then replaces the page response with the exported file.
Option Strict Off
Option Explicit On

Public Class relextrato
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The configured RelPath folder with "\relextratomensal.RPT" appended; like the settings
    ''' below, it is read each time a page instance is built, which happens once per request.
    ''' </summary>
    Public Documento As String = System.Configuration.ConfigurationSettings.AppSettings("RelPath") & "\relextratomensal.RPT"
    Public Servidor As String = System.Configuration.ConfigurationSettings.AppSettings("RelServer")
    Public Usuario As String = System.Configuration.ConfigurationSettings.AppSettings("usuario")
    Public Banco As String = System.Configuration.ConfigurationSettings.AppSettings("RelDataBase")
    Public Senha As String = System.Configuration.ConfigurationSettings.AppSettings("senha")
    Public Empresa As String = System.Configuration.ConfigurationSettings.AppSettings("Empresa")
    Public DadosEmpresa As String = "CYNEVEL"
    ''' <summary>
    ''' Passed as the last argument to CrystalExport.logonnew, after the server, database and
    ''' credentials.
    ''' </summary>
    Public Device As String = "StpWebExtratoMensal"
    Public CrystalExport As New CrystalExport
    Public webforms As New webforms
    Public RotinasDll As New Rotinas
    Public dr As SqlClient.SqlDataReader
    Public alertas As New Alerta
    Public ClientScripts As New ClientScripts
    Public menu As New menu
    Public Validacao As New validate
    Public util As New Utilitario
    Public xmlfile As New xmlfile

#Region " Código gerado pelo Web Form Designer "

    'Esta chamada é exigida pelo Web Form Designer.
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


    'OBS.: A declaração abaixo é exigida pelo Web Form Designer.
    'Não se remova ou se mova usando o Editor de códigos
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O método a seguir é exigido pelo Web Form Designer
        'Não o modifique usando o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Fills the list only on the first request. On postbacks the items and the user's selection
    ''' come back from view state, so refilling here would reset the choice before Imprimir reads
    ''' it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzir aqui o código do utilizador para inicializar a página
        If IsPostBack = False Then
            PopulaList()
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when the upper-cased value equals "F", so "f" and "F" both give False;
    ''' "T", an empty string or any other text gives True.
    ''' </summary>
    Function ConvertFlag(ByVal flag) As Object
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub PopulaList()
        ' Each label joins the bank, agency and account descriptions with single spaces, and the
        ' account code is the value, ordered by bank name. The inner join on tipocontabanco drops
        ' accounts whose tcocodigo has no matching row.
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstconta, "desc", "codigo")
        RotinasDll.InserirList(lstconta, "Selecione uma opção", 0)
        ' ListControl.SelectedValue throws when no item holds the value "0", so this line depends
        ' on such an item being in the list.
        lstconta.SelectedValue = 0
    End Sub

    Public Sub DESABILITACAMPOS()

    End Sub

    Public Sub hABILITACAMPOS()

    End Sub

    Public Sub LimpaTela()

    End Sub

    Public Sub validacampos()

    End Sub

    Public Sub Imprimir()

        ' Loading comes first because the parameter and logon calls below work through the same
        ' CrystalExport object.
        CrystalExport.objCrystalReportDocument.Load(Documento)
        ' Each filter value goes through Validacao.nulo with a fixed second argument and is read
        ' from the controls as submitted in this postback.
        CrystalExport.addparameter("@Mes", Validacao.nulo(lstmes.SelectedItem.Value, "11"))
        CrystalExport.addparameter("@Ano", Validacao.nulo(edtano.Text, "2006"))
        CrystalExport.addparameter("@Conta", Validacao.nulo(lstconta.SelectedItem.Value, 0))
        CrystalExport.addparameter("@TiPoMovimento", Validacao.nulo(lsttipomovimento.SelectedItem.Value, 3))


        CrystalExport.logonnew(Servidor, Banco, Usuario, Senha, Device)
        ' Clearing content and headers drops the page's own buffered output, so the response
        ' carries only the exported file.
        Response.ClearContent()
        Response.ClearHeaders()
        Response.ContentType = CrystalExport.relacionar(lstTipoExportacao.SelectedItem.Value)
        ' The file name is "relatorio" followed directly by the selected export value, with no dot
        ' added, so that value alone supplies any extension.
        Response.AddHeader("content-disposition", "attachment; filename = relatorio" & lstTipoExportacao.SelectedItem.Value)
        ' The string CreateReport returns is used as a server file path whose bytes are written
        ' into the response.
        Response.WriteFile(CrystalExport.CreateReport("TEMP", lstTipoExportacao.SelectedItem.Value, "PDF"))
        Response.Flush()
        ' Close ends the connection right after the flush, so the page's own markup never reaches
        ' the client.
        Response.Close()
    End Sub
    Protected WithEvents lstmes As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lsttipomovimento As System.Web.UI.WebControls.DropDownList
    Protected WithEvents edtano As System.Web.UI.WebControls.TextBox

    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub
End Class
