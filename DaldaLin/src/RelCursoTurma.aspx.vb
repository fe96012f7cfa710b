' Exports a Crystal Reports document filtered by course and class and sends it as a download. The
' first request fills the course list and seeds the class list with a single 0 entry. Picking a
' course reloads that course's classes through populaturma. The print button runs Imprimir, which
' loads the report, passes both selected codes as parameters, logs on with the configured
' credentials and streams the export in place of the page.
Imports System.Data.SqlClient
Public Class RelCursoTurma
    Inherits System.Web.UI.Page

    Public Documento As String = System.Configuration.ConfigurationSettings.AppSettings("RelPath") + "\RelCursoTurma.RPT"
    Public Servidor As String = System.Configuration.ConfigurationSettings.AppSettings("RelServer")
    Public Usuario As String = System.Configuration.ConfigurationSettings.AppSettings("usuario")
    Public Banco As String = System.Configuration.ConfigurationSettings.AppSettings("RelDataBase")
    Public Senha As String = System.Configuration.ConfigurationSettings.AppSettings("senha")
    Public Empresa As String = System.Configuration.ConfigurationSettings.AppSettings("Empresa")
    Public DadosEmpresa As String = "CYNEVEL"
    Public Device As String = "StpWebRelCursoTurma"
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
            ' Loading only on the first request keeps the user's course and class choices across
            ' postbacks.
            PopulaList()
        End If
    End Sub
    ''' <summary>
    ''' Only "F", in either case, yields False; anything else, such as "T" or "", yields True.
    ''' </summary>
    Function ConvertFlag(ByVal flag)
        If UCase(flag) = "F" Then
            Return False
        Else
            Return True
        End If
    End Function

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
        CrystalExport.addparameter("@CurCodigo", Validacao.nulo(lstCurDescricao.SelectedItem.Value, 0))
        CrystalExport.addparameter("@TurCodigo", Validacao.nulo(lstTurCodigo.SelectedItem.Value, 0))
        CrystalExport.logonnew(Servidor, Banco, Usuario, Senha, Device)
        Response.ClearContent()
        Response.ClearHeaders()


        Response.ContentType = CrystalExport.relacionar(lstTipoExportacao.SelectedItem.Value)
        ' The export value is appended directly to "relatorio"; the list values carry their dot,
        ' so ".pdf" gives "relatorio.pdf".
        Response.AddHeader("content-disposition", "attachment; filename = relatorio" + lstTipoExportacao.SelectedItem.Value)
        ' CreateReport returns the path of the file it writes under "TEMP", and WriteFile copies
        ' that file into the response.
        Response.WriteFile(CrystalExport.CreateReport("TEMP", lstTipoExportacao.SelectedItem.Value, "PDF"))
        Response.Flush()
        ' End ends the response so no page markup follows the file.
        Response.End()
    End Sub

    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub

    ''' <summary>
    ''' Each course change rebuilds the class list, so the classes offered match the chosen course.
    ''' </summary>
    Private Sub lstCurDescricao_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCurDescricao.SelectedIndexChanged
        populaturma()
    End Sub
    Sub populaturma()
        If CType(lstCurDescricao.SelectedItem.Value, Double) <> 0 And lstCurDescricao.SelectedItem.Value <> "" Then
            ' The course code passes through CLng before it is placed in the query. For course 7
            ' the list holds the classes with curcodigo=7, ordered by description.
            RotinasDll.ShowList("SELECT turcodigo , turdescricao FROM turma where curcodigo=" & CLng(Validacao.nulo(lstCurDescricao.SelectedItem.Value, 0)) & "   ORDER BY turdescricao", "banco", lstTurCodigo, "turDescricao", "turcodigo")
            ' Todas is added with value 0 and selected, so a course can be printed across all its
            ' classes.
            RotinasDll.InserirList(lstTurCodigo, "Todas", 0)
            lstTurCodigo.SelectedValue = 0

        Else
            ' Without a course, the class list is reduced to a single 0 entry and the course value
            ' is forced back to 0.
            lstTurCodigo.Items.Clear()
            RotinasDll.InserirList(lstTurCodigo, "Todos", 0)
            lstCurDescricao.SelectedItem.Value = 0

        End If


    End Sub
    Sub PopulaList()

        RotinasDll.ShowList("SELECT curCodigo, curDescricao FROM curso  ORDER BY curDescricao", "banco", lstCurDescricao, "curDescricao", "curCodigo")
        RotinasDll.InserirList(lstCurDescricao, "Todos", 0)
        lstCurDescricao.SelectedValue = 0
        ' Until a course is picked, the class list holds only the Todas entry, so its value 0 is
        ' what Imprimir sends.
        RotinasDll.InserirList(lstTurCodigo, "Todas", 0)
        lstTurCodigo.SelectedValue = 0
    End Sub

End Class
