<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadDespesaFixa" %>
<html>
<head><title>Despesas fixas</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Despesas fixas</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <asp:Label ID="lblstatus" runat="server" /> <asp:TextBox ID="edtflagincatu" runat="server" style="display:none" />
  <p>Ano <asp:TextBox ID="edtPlcAno" runat="server" /> Valor <asp:TextBox ID="edtPlcValor" runat="server" /> Dia de vencimento <asp:TextBox ID="edtPlcDiaVencimento" runat="server" /></p>
  <p>Mês inicial <asp:TextBox ID="edtPlcMesInicio" runat="server" /> final <asp:TextBox ID="edtPlcMesFim" runat="server" /> <asp:DropDownList ID="DropDownList1" runat="server" /> <asp:DropDownList ID="DropDownList2" runat="server" /></p>
</form>
</body>
</html>
