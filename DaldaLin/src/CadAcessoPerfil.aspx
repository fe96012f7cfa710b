<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAcessoPerfil" %>
<html>
<head><title>Perfis</title></head>
<body>
<form id="Form1" runat="server">
  <asp:Button ID="btnAcesso" runat="server" Text="Acesso" OnClick="gotoAcesso" />
  <asp:Button ID="btnPerfil" runat="server" Text="Perfil" OnClick="gotoPerfil" />
  <asp:Button ID="btnUsuario" runat="server" Text="Usuário" OnClick="gotoUsuario" />
  <h2><asp:Label ID="lblTitulo" runat="server" Text="Perfis" /></h2>
  <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
  <asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
  <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
  <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
  <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
  <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
  <asp:Button ID="btnSair" runat="server" Text="Sair" OnClick="gotoSair" />
  <p><asp:Label ID="lblstatus" runat="server" /></p>
  <asp:Panel ID="pnlCadastro" runat="server">
    <p><asp:Label ID="lblPerCodigo" runat="server" Text="Código" /> <asp:TextBox ID="edtPerCodigo" runat="server" MaxLength="10" /></p>
    <p><asp:Label ID="lblPerDescricao" runat="server" Text="Descrição" /> <asp:TextBox ID="edtPerDescricao" runat="server" MaxLength="50" /></p>
  </asp:Panel>
  <input type="hidden" id="edtFlagIncAtu" runat="server" />
  <input type="hidden" id="Hidden1" runat="server" />
  <asp:LinkButton ID="lnkDgConsulta" runat="server" Text="Exibir Relação de Perfis" OnClick="HabilitaGrid" />
  <asp:Panel ID="PanelGrid" runat="server">
    <asp:DataGrid ID="dgConsulta" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornaDados">
      <Columns>
        <asp:ButtonColumn CommandName="Select" Text="Selecionar" />
        <asp:BoundColumn DataField="PerCodigo" HeaderText="Código" />
        <asp:BoundColumn DataField="PerDescricao" HeaderText="Descrição" />
      </Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
