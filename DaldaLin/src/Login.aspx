<%@ Page AutoEventWireup="false" Inherits="DaldaLin.Login" %>
<html>
<head><title>Login</title></head>
<body>
<form id="Form1" runat="server">
  <asp:Image ID="Image1" runat="server" AlternateText="DaldaLin" />
  <h2><asp:Label ID="lbltitulo" runat="server" Text="Acesso ao sistema" /></h2>
  <p><asp:Label ID="lblUsuario" runat="server" Text="Usuário" AssociatedControlID="edtusuario" />
    <asp:TextBox ID="edtusuario" runat="server" /></p>
  <p><asp:Label ID="lblSenha" runat="server" Text="Senha" AssociatedControlID="edtsenha" />
    <asp:TextBox ID="edtsenha" runat="server" TextMode="Password" /></p>
  <p><asp:Button ID="btnEntrar" runat="server" Text="Entrar" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /></p>
</form>
</body>
</html>
