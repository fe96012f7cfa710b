' Created by the pages, no member is used.
Public Class xmlfile
End Class
