Option Strict On
Option Explicit On


Partial Public Class RelCursoTurma

    '''<summary>
    '''Controle lstCurDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstCurDescricao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle edtFlagIncAtu.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents edtflagincatu As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controle Label1.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle Label2.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblstatus.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblstatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lstTurCodigo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstTurCodigo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle btnImprimir.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents btnImprimir As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controle lstTipoExportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstTipoExportacao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle lblTipoExportacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblTipoExportacao As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblPesquisaCliente.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblPesquisaCliente As Global.System.Web.UI.WebControls.Label
End Class
