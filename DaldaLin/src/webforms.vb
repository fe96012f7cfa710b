Imports System.Web.UI

' class de suporte aos formulários: state of every input on a page at once; buttons and grids are left alone.
Public Class webforms
    Public Sub DisableFields(ByVal Pagina As Control)
        Habilitar(Pagina, False)
    End Sub

    Public Sub EnabledFields(ByVal Pagina As Control)
        Habilitar(Pagina, True)
    End Sub

    Public Sub ClearFields(ByVal Pagina As Control)
        ' Walks the whole control tree by recursion but never enters a DataGrid, so text boxes
        ' inside grid rows keep their text; lists keep their selection.
        For Each c As Control In Pagina.Controls
            If TypeOf c Is TextBox Then CType(c, TextBox).Text = ""
            If Not TypeOf c Is DataGrid Then ClearFields(c)
        Next
    End Sub

    Public Sub DisableDropDownlist(ByVal Pagina As Control)
        For Each c As Control In Pagina.Controls
            ' Only EnabledFields turns these back on, since ListControl covers DropDownList.
            If TypeOf c Is DropDownList Then CType(c, DropDownList).Enabled = False
            If Not TypeOf c Is DataGrid Then DisableDropDownlist(c)
        Next
    End Sub

    Public Sub SelectListValue(ByVal Lista As ListControl, ByVal Valor As String, ByVal Modo As String)
        For Each item As ListItem In Lista.Items
            ' Modo "value" compares item values and any other Modo compares texts. Trailing spaces
            ' on either side are ignored, so "SP  " matches "SP". The first match becomes the only
            ' selection; with no match, the old selection stays.
            If RTrim(IIf(LCase(Modo) = "value", item.Value, item.Text)) = RTrim(Valor) Then
                Lista.ClearSelection()
                item.Selected = True
                Exit Sub
            End If
        Next
    End Sub

    Private Sub Habilitar(ByVal Pai As Control, ByVal Estado As Boolean)
        For Each c As Control In Pai.Controls
            ' ListControl covers drop-downs, list boxes and check and radio lists, and CheckBox
            ' also covers RadioButton; buttons are none of these, so they keep their state.
            If TypeOf c Is TextBox OrElse TypeOf c Is ListControl OrElse TypeOf c Is CheckBox Then CType(c, WebControl).Enabled = Estado
            If Not TypeOf c Is DataGrid Then Habilitar(c, Estado)
        Next
    End Sub
End Class
