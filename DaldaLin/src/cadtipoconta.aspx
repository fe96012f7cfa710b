<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadTipoConta" %>
<html>
<head><title>Tipos de Conta</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Tipos de Conta</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lblTicCodigo" runat="server" /></p>
  <p>Descrição <asp:TextBox ID="edtTicDescricao" runat="server" /></p>
</form>
</body>
</html>
