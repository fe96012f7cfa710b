<%@ Application Inherits="RenvoDex.Global" %>
