' Exports a Crystal Reports document filtered by year and bank account and sends it to the browser
' as a download. The first request fills the account list. The print button then runs Imprimir,
' which loads the report file, sets both parameters from the form, logs on with the configured
' server and credentials, and streams the exported file in place of the page.
Imports System.Data.SqlClient
Public Class RelBalanceteAnual
    Inherits System.Web.UI.Page
    Public Documento As String = System.Configuration.ConfigurationSettings.AppSettings("RelPath") + "\RelBalanceteAnual.RPT"
    Public Servidor As String = System.Configuration.ConfigurationSettings.AppSettings("RelServer")
    Public Usuario As String = System.Configuration.ConfigurationSettings.AppSettings("usuario")
    Public Banco As String = System.Configuration.ConfigurationSettings.AppSettings("RelDataBase")
    Public Senha As String = System.Configuration.ConfigurationSettings.AppSettings("senha")
    Public Empresa As String = System.Configuration.ConfigurationSettings.AppSettings("Empresa")
    Public DadosEmpresa As String = "CYNEVEL"
    Public Device As String = "StpWebRelBalanceteAnual"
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

    'Esta chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'A declaração de espaço reservado a seguir é exigida pelo Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Chamada requerida pelo Web Form Designer
        'Não a modifique com o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not (IsPostBack) Then
            PopulaList()
           
        End If
    End Sub
    ''' <summary>
    ''' Only "F", in either case, yields False; any other value, such as "T" or an empty string,
    ''' yields True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function
    Sub PopulaList()

        ' The column aliases desc and codigo serve as the display and value fields. Each entry
        ' shows the bank, agency and account descriptions joined by spaces and carries the account
        ' code, ordered by bank name.
        RotinasDll.ShowList("select 'desc' =( bc.bcndescricao + ' ' + ag.agedescricao + ' ' + cb.cbcdescricao) ,'codigo' = cb.cbccodigo from contabanco cb, agencia ag, banco bc, tipocontabanco tcb where cb.agecodigo = ag.agecodigo and cb.tcocodigo = tcb.tcocodigo and ag.bcncodigo = bc.bcncodigo order by bc.bcndescricao", "banco", lstconta, "desc", "codigo")
        ' The placeholder gets value 0 and is selected, so printing without choosing an account
        ' sends 0 as @Conta.
        RotinasDll.InserirList(lstconta, "Selecione uma opção", 0)
        lstconta.SelectedValue = 0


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
        CrystalExport.addparameter("@Ano", Validacao.nulo(edtano.Text, "2006"))
        CrystalExport.addparameter("@Conta", Validacao.nulo(lstconta.SelectedItem.Value, 0))
        CrystalExport.logonnew(Servidor, Banco, Usuario, Senha, Device)
        ' Clearing content and headers drops anything already buffered, so the response carries
        ' only the exported file.
        Response.ClearContent()
        Response.ClearHeaders()


        ' The same export value picks the content type through relacionar and is appended directly
        ' to "relatorio" to form the download name.
        Response.ContentType = CrystalExport.relacionar(lstTipoExportacao.SelectedItem.Value)
        Response.AddHeader("content-disposition", "attachment; filename = relatorio" + lstTipoExportacao.SelectedItem.Value)
        ' CreateReport returns the path of the file it produces under "TEMP", and WriteFile
        ' streams that file into the response.
        Response.WriteFile(CrystalExport.CreateReport("TEMP", lstTipoExportacao.SelectedItem.Value, "PDF"))
        Response.Flush()
        Response.Close()
    End Sub

    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub
End Class
