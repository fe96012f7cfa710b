Option Strict On
Option Explicit On


Partial Public Class RelBalanceteAnual

    '''<summary>
    '''Controle lblstatus.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblstatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle edtFlagIncAtu.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents edtflagincatu As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controle lblPesqCliCodigo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblPesqCliCodigo As Global.System.Web.UI.WebControls.Label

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

    '''<summary>
    '''Controle lstconta.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstconta As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle Label22.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle edtano.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Para modificar, mova a declaração de campo do arquivo de designer no arquivo code-behind.
    '''</remarks>
    Protected WithEvents edtano As Global.System.Web.UI.WebControls.TextBox
End Class
