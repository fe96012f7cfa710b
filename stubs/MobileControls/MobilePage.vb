' Stand-in for the ASP.NET mobile controls (System.Web.Mobile.dll holds no types under Mono): only what
' RenvoDex's index uses. A MobilePage shows one form at a time, the first one until the code sets another.
Imports System.Web.UI

Public Class MobilePage
    Inherits Page

    ' The form's ID is kept in view state, so the active form survives postbacks.
    Public Property ActiveForm As Form
        Get
            If ViewState("ActiveForm") IsNot Nothing Then Return CType(FindControl(CStr(ViewState("ActiveForm"))), Form)
            For Each c As Control In Controls
                If TypeOf c Is Form Then Return CType(c, Form)
            Next
            Return Nothing
        End Get
        Set(value As Form)
            ViewState("ActiveForm") = value.ID
        End Set
    End Property
End Class

' A server form that renders only while it is the page's active form.
Public Class Form
    Inherits HtmlControls.HtmlForm

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        If CType(Page, MobilePage).ActiveForm Is Me Then MyBase.Render(writer)
    End Sub
End Class
