Imports System.Web

' Validation of required fields and defaults for empty values.
Public Class validate
    Public Result As Integer = 0

    Public Function nulo(ByVal Valor As Object, ByVal Padrao As Object) As Object
        If Valor Is Nothing OrElse IsDBNull(Valor) OrElse CStr(Valor) = "" Then Return Padrao
        Return Valor
    End Function

    ' Kind "nulo" fails on an empty or blank value; the call with "finaliza" shows what was gathered.
    Public Sub allvalidator(ByVal Valor As Object, ByVal Tipo As String, ByVal Campo As String, Optional ByVal Finaliza As String = "", Optional ByRef Mensagem As String = "")
        If LCase(Tipo) = "nulo" AndAlso Trim(CStr(nulo(Valor, ""))) = "" Then
            Result = -1
            Mensagem &= Campo & "\n"
        End If
        If LCase(Finaliza) = "finaliza" AndAlso Result = -1 Then
            Call New ClientScripts().ClientAlert(Mensagem)
        End If
    End Sub
End Class
