<%@ Page AutoEventWireup="false" Inherits="DaldaLin.RelBalanceteAnual" %>
<html>
<head><title>Balancete Anual</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Balancete Anual</h2>
  <p>Ano <asp:TextBox ID="edtano" runat="server" /></p>
  <p>Conta <asp:DropDownList ID="lstconta" runat="server" /></p>
  <p>Exportar como <asp:DropDownList ID="lstTipoExportacao" runat="server"><asp:ListItem Value=".pdf">PDF</asp:ListItem><asp:ListItem Value=".doc">Word</asp:ListItem><asp:ListItem Value=".xls">Excel</asp:ListItem></asp:DropDownList>
    <asp:Button ID="btnImprimir" runat="server" Text="Imprimir" /></p>
</form>
</body>
</html>
