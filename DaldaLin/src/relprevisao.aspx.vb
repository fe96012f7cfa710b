' Produces a downloadable report from the report file in Documento, filtered by the month, year,
' bank account and movement type picked on the page. Only the first request fills the account
' list, through Page_Load. The print button's postback calls Imprimir, which loads the report,
' sets four parameters and logs on with server, database and credentials from application
' settings. It then streams the exported file in place of the page.
Option Strict Off
Option Explicit On

Public Class Relprevisao
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Formed by appending "\RelPrevisao.RPT" to the configured RelPath folder. Like the other
    ''' settings, it is read again for each page instance, which means each request.
    ''' </summary>
    Public Documento As String = System.Configuration.ConfigurationSettings.AppSettings("RelPath") & "\RelPrevisao.RPT"
    Public Servidor As String = System.Configuration.ConfigurationSettings.AppSettings("RelServer")
    Public Usuario As String = System.Configuration.ConfigurationSettings.AppSettings("usuario")
    Public Banco As String = System.Configuration.ConfigurationSettings.AppSettings("RelDataBase")
    Public Senha As String = System.Configuration.ConfigurationSettings.AppSettings("senha")
    Public Empresa As String = System.Configuration.ConfigurationSettings.AppSettings("Empresa")
    Public DadosEmpresa As String = "CYNEVEL"
    ''' <summary>
    ''' Given to CrystalExport.logonnew as its final argument, following the server, database and
    ''' credentials.
    ''' </summary>
    Public Device As String = "StpWebRelPrevisao"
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
    ''' The list is only filled when the page is not posting back. Refilling it on a postback would
    ''' put the selection back on the placeholder and discard the account the user chose.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzir aqui o código do utilizador para inicializar a página
        If IsPostBack = False Then
            PopulaList()
        End If
    End Sub
    ''' <summary>
    ''' Gives False only for "F" after upper-casing, so lower-case "f" counts too. Any other input,
    ''' empty text included, yields True.
    ''' </summary>
    Function ConvertFlag(ByVal flag) As Object
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub PopulaList()
        ' Labels read as bank, agency and account descriptions separated by spaces, with the
        ' account code as value, sorted by bank description. Joining tipocontabanco keeps only
        ' accounts whose tcocodigo has a matching type row.
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstconta, "desc", "codigo")
        RotinasDll.InserirList(lstconta, "Selecione uma opção", 0)
        ' Assigning SelectedValue throws if no item has the value "0", so the list must contain
        ' one.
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

        ' The report is loaded before any parameter or logon call, since those calls act through
        ' this same CrystalExport object.
        CrystalExport.objCrystalReportDocument.Load(Documento)
        CrystalExport.addparameter("@Mes", Validacao.nulo(lstmes.SelectedItem.Value, "11"))
        CrystalExport.addparameter("@Ano", Validacao.nulo(edtano.Text, "2006"))
        ' Each parameter value is passed through Validacao.nulo along with a fixed second
        ' argument.
        CrystalExport.addparameter("@Conta", Validacao.nulo(lstconta.SelectedItem.Value, 0))
        CrystalExport.addparameter("@TiPoMovimento", Validacao.nulo(lsttipomovimento.SelectedItem.Value, 3))


        CrystalExport.logonnew(Servidor, Banco, Usuario, Senha, Device)
        ' Removing buffered content and headers leaves nothing but the exported file in the
        ' response.
        Response.ClearContent()
        Response.ClearHeaders()
        Response.ContentType = CrystalExport.relacionar(lstTipoExportacao.SelectedItem.Value)
        ' The download name is "relatorio" joined with the selected export value and no separator,
        ' so the extension comes from that value.
        Response.AddHeader("content-disposition", "attachment; filename = relatorio" & lstTipoExportacao.SelectedItem.Value)
        ' The return of CreateReport is treated as a server-side file path, and that file's
        ' contents become the response body.
        Response.WriteFile(CrystalExport.CreateReport("TEMP", lstTipoExportacao.SelectedItem.Value, "PDF"))
        Response.Flush()
        ' After the flush, Close drops the connection, so normal page rendering is never
        ' delivered.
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
