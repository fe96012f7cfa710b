<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadDescricaoTitulo" %>
<html>
<head><title>Descrições de Título</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Descrições de Título</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lbltICCodigo" runat="server" /></p>
  <p>Classificação <asp:DropDownList ID="lstClsCodigo" runat="server" /></p>
  <p>Título <asp:TextBox ID="edtTicDescricao" runat="server" /></p>
  <p>Situação <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal"><asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem></asp:RadioButtonList></p>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE"><Columns>
    <asp:BoundColumn DataField="TicCodigo" HeaderText="Código" /><asp:BoundColumn DataField="TicDescricao" HeaderText="Título" /><asp:BoundColumn DataField="ClsDescricao" HeaderText="Classificação" /><asp:BoundColumn DataField="FlagSituacao" HeaderText="Situação" />
    <asp:ButtonColumn Text="Abrir" CommandName="Select" /></Columns></asp:DataGrid>
</form>
</body>
</html>
