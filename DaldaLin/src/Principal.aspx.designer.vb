Option Strict On
Option Explicit On


Partial Public Class Principal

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
End Class
