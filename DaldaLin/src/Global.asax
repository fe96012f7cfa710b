<%@ Application Inherits="DaldaLin.Global" %>
