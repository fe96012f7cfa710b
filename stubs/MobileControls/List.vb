' Stand-in for the ASP.NET mobile controls (System.Web.Mobile.dll holds no types under Mono): a List of
' <Item Text="..." Value="..." /> markup items, each shown as a link that raises ItemCommand.
Imports System.Web
Imports System.Web.UI

Public Delegate Sub ListCommandEventHandler(sender As Object, e As ListCommandEventArgs)

Public Class ListCommandEventArgs
    Inherits WebControls.CommandEventArgs
    Public ReadOnly ListItem As MobileListItem

    ''' <summary>
    ''' commandSource is ignored here, while the real ListCommandEventArgs exposes it as
    ''' CommandSource.
    ''' </summary>
    Public Sub New(item As MobileListItem, commandSource As Object)
        MyBase.New("", Nothing)
        ListItem = item
    End Sub
End Class

Public Class MobileListItem
    Inherits Control
    Public Property Text As String
    Public Property Value As String
End Class

Public Class ListControlBuilder
    Inherits ControlBuilder

    Public Overrides Function GetChildControlType(tagName As String, attribs As IDictionary) As Type
        If String.Equals(tagName, "Item", StringComparison.OrdinalIgnoreCase) Then Return GetType(MobileListItem)
        Return Nothing
    End Function
End Class

<ControlBuilder(GetType(ListControlBuilder))>
Public Class List
    Inherits Control
    Implements IPostBackEventHandler
    Public ReadOnly Items As New Collections.Generic.List(Of MobileListItem)
    Public Event ItemCommand As ListCommandEventHandler

    Protected Overrides Sub AddParsedSubObject(obj As Object)
        If TypeOf obj Is MobileListItem Then Items.Add(CType(obj, MobileListItem))
    End Sub

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        For i As Integer = 0 To Items.Count - 1
            writer.Write("<a href=""{0}"">{1}</a><br />", HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackClientHyperlink(Me, CStr(i), True)), HttpUtility.HtmlEncode(Items(i).Text))
        Next
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Page.ClientScript.ValidateEvent(UniqueID, eventArgument)
        RaiseEvent ItemCommand(Me, New ListCommandEventArgs(Items(CInt(eventArgument)), Me))
    End Sub
End Class
