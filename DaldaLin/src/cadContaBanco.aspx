<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadContaBanco" %>
<html>
<head><title>Contas Bancárias</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Contas Bancárias</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lblcbcCodigo" runat="server" /></p>
  <p>Agência <asp:DropDownList ID="lstageCodigo" runat="server" /></p>
  <p>Tipo <asp:DropDownList ID="lsttcocodigo" runat="server" /></p>
  <p>Conta <asp:TextBox ID="edtCbcDescricao" runat="server" /></p>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE"><Columns>
    <asp:BoundColumn DataField="CbcCodigo" HeaderText="Código" /><asp:BoundColumn DataField="CbcDescricao" HeaderText="Conta" /><asp:BoundColumn DataField="Agencia" HeaderText="Agência" /><asp:BoundColumn DataField="TcoDescricao" HeaderText="Tipo" /><asp:BoundColumn DataField="FlagSituacao" HeaderText="Situação" />
    <asp:ButtonColumn Text="Abrir" CommandName="Select" /></Columns></asp:DataGrid>
</form>
</body>
</html>
