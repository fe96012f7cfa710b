' Stand-in for the ASP.NET mobile controls (System.Web.Mobile.dll holds no types under Mono): the simple
' controls are the WebControls that do the same job; ObjectList shows its data source as a table.
Imports System.Web.UI

Public Class Label
    Inherits WebControls.Label
End Class

Public Class Command
    Inherits WebControls.Button
End Class

Public Class TextBox
    Inherits WebControls.TextBox

    Public Property Password As Boolean
        Get
            Return TextMode = WebControls.TextBoxMode.Password
        End Get
        Set(value As Boolean)
            TextMode = If(value, WebControls.TextBoxMode.Password, WebControls.TextBoxMode.SingleLine)
        End Set
    End Property
End Class

Public Class ObjectList
    Inherits WebControls.GridView

    ' A data reader is read into a table at once (the caller closes it right after), whose columns the grid shows.
    Public Overrides Property DataSource As Object
        Get
            Return MyBase.DataSource
        End Get
        Set(value As Object)
            If TypeOf value Is Data.IDataReader Then
                Dim tabela As New Data.DataTable
                tabela.Load(CType(value, Data.IDataReader))
                value = tabela
            End If
            MyBase.DataSource = value
        End Set
    End Property
End Class
