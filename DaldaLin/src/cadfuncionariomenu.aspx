<%@ Page AutoEventWireup="false" Inherits="DaldaLin.cadfuncionariomenu" %>
<html>
<head><title>Funcionários</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Funcionários</h2>
  <asp:Button ID="btnFuncionario" runat="server" Text="Funcionário" PostBackUrl="cadFuncionario.aspx" />
  <asp:Button ID="btnEndereco" runat="server" Text="Endereço" PostBackUrl="cadFuncionarioEndereco.aspx" />
</form>
</body>
</html>
