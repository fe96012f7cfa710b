<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAgencia" %>
<html>
<head><title>Agências</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Agências</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lblageCodigo" runat="server" /></p>
  <p>Banco <asp:DropDownList ID="lstBcnCodigo" runat="server" /></p>
  <p>Agência <asp:TextBox ID="edtAgeDescricao" runat="server" /></p>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE"><Columns>
    <asp:BoundColumn DataField="AgeCodigo" HeaderText="Código" /><asp:BoundColumn DataField="AgeDescricao" HeaderText="Agência" /><asp:BoundColumn DataField="BcnDescricao" HeaderText="Banco" />
    <asp:ButtonColumn Text="Abrir" CommandName="Select" /></Columns></asp:DataGrid>
</form>
</body>
</html>
