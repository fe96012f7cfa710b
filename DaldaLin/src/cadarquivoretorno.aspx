<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadArquivoRetorno" %>
<html>
<head><title>Arquivo retorno</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Arquivo retorno</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <asp:Label ID="lblstatus" runat="server" /> <asp:TextBox ID="edtflagincatu" runat="server" style="display:none" />
</form>
</body>
</html>
