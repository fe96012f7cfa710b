<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAcessoMenu" %>
<html>
<head><title>Controle de Acesso</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Controle de Acesso</h2>
  <p><a href="CadAcesso.aspx">Permissões</a> | <a href="CadAcessoPerfil.aspx">Perfis</a> | <a href="CadAcessoUsuario.aspx">Usuários</a></p>
</form>
</body>
</html>
