' class de janelas box: created by the pages, no member is used.
Public Class Alerta
End Class
