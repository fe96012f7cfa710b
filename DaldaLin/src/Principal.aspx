<%@ Page AutoEventWireup="false" Inherits="DaldaLin.Principal" %>
<html>
<head><title>Principal</title></head>
<body>
<form id="Form1" runat="server">
  <h2><asp:Label ID="lblstatus" runat="server" Text="Bem-vindo. Escolha uma opção no menu acima." /></h2>
  <asp:TextBox ID="edtflagincatu" runat="server" style="display:none" />
</form>
</body>
</html>
