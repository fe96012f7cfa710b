Option Strict On
Option Explicit On


Partial Public Class PlanoContaItens

    '''<summary>
    '''Controle edtflagincatu.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents edtflagincatu As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Controle btnPlano.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents btnPlano As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controle BtnItens.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents BtnItens As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controle pnlItens.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlItens As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle Panel1.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lblAReceber.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblAReceber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle Label26.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lstClsDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstClsDescricao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle Label25.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lstTicDescricao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstTicDescricao As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle Label17.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lstFpgCodigo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstFpgCodigo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle Label24.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lstfuncodigo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lstfuncodigo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Controle Label15.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle Label22.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblstatus.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblstatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle DgPesquisa.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents DgPesquisa As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''Controle pnlInsert.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents pnlInsert As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controle lblpcicodigo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblpcicodigo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle lblplccodigo.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents lblplccodigo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controle edtVlrTotal.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents edtVlrTotal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controle rdbsituacao.
    '''</summary>
    '''<remarks>
    '''Campo gerado automaticamente.
    '''Modificar a Declaração do campo move-o da Designer para o arquivo code-behind.
    '''</remarks>
    Protected WithEvents rdbsituacao As Global.System.Web.UI.WebControls.RadioButtonList
End Class
