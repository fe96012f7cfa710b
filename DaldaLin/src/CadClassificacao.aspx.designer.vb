Partial Public Class CadClassificacao

    '''<summary>
    '''lblstatus control.
    '''</summary>
    Protected WithEvents lblstatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edtflagincatu control.
    '''</summary>
    Protected WithEvents edtflagincatu As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pnlCadastro control.
    '''</summary>
    Protected WithEvents pnlCadastro As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblCadastro control.
    '''</summary>
    Protected WithEvents lblCadastro As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DgPesquisa control.
    '''</summary>
    Protected WithEvents DgPesquisa As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''pnlInsert control.
    '''</summary>
    Protected WithEvents pnlInsert As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblClsCodigo control.
    '''</summary>
    Protected WithEvents lblClsCodigo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edtClsDescricao control.
    '''</summary>
    Protected WithEvents edtClsDescricao As Global.System.Web.UI.WebControls.TextBox
End Class
