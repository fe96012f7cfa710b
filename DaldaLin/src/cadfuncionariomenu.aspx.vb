Public Class cadfuncionariomenu
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Field names must match the control IDs in the page markup; ASP.NET assigns these fields by
    ''' name, so renaming either side leaves the field Nothing.
    ''' </summary>
    Protected WithEvents btnFuncionario As System.Web.UI.WebControls.Button
    Protected WithEvents btnEndereco As System.Web.UI.WebControls.Button

#Region " Código gerado pelo Web Form Designer "

    'O Web Form Designer requer esta chamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'OBS: A declaração a seguir é requerida pelo Web Form Designer.
    'Não a exclua nem a mova.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esta chamada de método
        'Não a modifique com o editor de códigos.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

End Class
