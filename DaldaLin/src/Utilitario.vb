' The signed-in name is "user&&profile"; PegarParametro returns its n-th part, from 1.
Public Class Utilitario
    Public Function PegarParametro(ByVal Texto As String, ByVal Posicao As Integer) As String
        Dim partes() As String = Split(Texto & "", "&")
        If Posicao < 1 OrElse Posicao > partes.Length Then Return ""
        Return partes(Posicao - 1)
    End Function
End Class
