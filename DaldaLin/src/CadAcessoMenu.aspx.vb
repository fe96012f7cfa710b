Public Class CadAcessoMenu
    Inherits System.Web.UI.Page

#Region " Código gerado pelo Web Form Designer "

    'Essa chamada é exigida pelo Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: O Web Form Designer requer esse método.
        'Não o modifique com o editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' This page has no logic of its own. Page_Load is empty, so a request only renders the page
    ''' markup.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzir aqui o código de usuário para inicializar a página
    End Sub

End Class
