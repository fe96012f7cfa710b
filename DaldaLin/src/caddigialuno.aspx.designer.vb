Partial Public Class cadAlunoDigitalizacao

    '''<summary>
    '''lblCadastro control.
    '''</summary>
    Protected WithEvents lblCadastro As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LBLALUCODIGO control.
    '''</summary>
    Protected WithEvents LBLALUCODIGO As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblalunome control.
    '''</summary>
    Protected WithEvents lblalunome As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7 control.
    '''</summary>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''edtEndObs control.
    '''</summary>
    Protected WithEvents edtEndObs As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DgPesquisa control.
    '''</summary>
    Protected WithEvents DgPesquisa As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''pnlInsert control.
    '''</summary>
    Protected WithEvents pnlInsert As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlCadastro control.
    '''</summary>
    Protected WithEvents pnlCadastro As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''edtflagincatu control.
    '''</summary>
    Protected WithEvents edtflagincatu As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lstTipo control.
    '''</summary>
    Protected WithEvents lstTipo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Image1 control.
    '''</summary>
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
End Class
