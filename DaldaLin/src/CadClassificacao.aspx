<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadClassificacao" %>
<html>
<head><title>Classificações</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Classificações</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lblClsCodigo" runat="server" /></p>
  <p>Classificação <asp:TextBox ID="edtClsDescricao" runat="server" /></p>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE"><Columns>
    <asp:BoundColumn DataField="ClsCodigo" HeaderText="Código" /><asp:BoundColumn DataField="ClsDescricao" HeaderText="Classificação" />
    <asp:ButtonColumn Text="Abrir" CommandName="Select" /></Columns></asp:DataGrid>
</form>
</body>
</html>
