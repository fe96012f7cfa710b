<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAcessoUsuario" %>
<html>
<head><title>Usuários</title></head>
<body>
<form id="Form1" runat="server">
  <asp:Button ID="btnAcesso" runat="server" Text="Acesso" OnClick="gotoAcesso" />
  <asp:Button ID="btnPerfil" runat="server" Text="Perfil" OnClick="gotoPerfil" />
  <asp:Button ID="btnUsuario" runat="server" Text="Usuário" OnClick="gotoUsuario" />
  <h2><asp:Label ID="lblTitulo" runat="server" Text="Usuários" /></h2>
  <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
  <asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
  <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
  <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
  <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
  <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
  <asp:Button ID="btnSair" runat="server" Text="Sair" OnClick="gotoSair" />
  <p><asp:Label ID="lblstatus" runat="server" /></p>
  <asp:Panel ID="pnlCadastro" runat="server">
    <p><asp:Label ID="lblUsuLogin" runat="server" Text="Login" /> <asp:TextBox ID="edtUsuLogin" runat="server" MaxLength="20" AutoPostBack="True" /></p>
    <p><asp:Label ID="lblUsuNome" runat="server" Text="Nome" /> <asp:TextBox ID="edtUsuNome" runat="server" MaxLength="60" /></p>
    <p><asp:Label ID="lblNewSenha" runat="server" Text="Nova senha" /> <asp:TextBox ID="edtNewSenha" runat="server" TextMode="Password" MaxLength="30" /></p>
    <p><asp:Label ID="lblPerCodigo" runat="server" Text="Perfil" /> <asp:DropDownList ID="lstPerCodigo" runat="server" /></p>
  </asp:Panel>
  <input type="hidden" id="edtFlagIncAtu" runat="server" />
  <input type="hidden" id="edtususenha" runat="server" />
  <input type="hidden" id="edtvarusucodusuario" runat="server" />
  <asp:LinkButton ID="lnkDgConsulta" runat="server" Text="Exibir Relação de Usuários" OnClick="HabilitaGrid" />
  <asp:Panel ID="PanelGrid" runat="server">
    <asp:DataGrid ID="dgConsulta" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornaDados">
      <Columns>
        <asp:ButtonColumn CommandName="Select" Text="Selecionar" />
        <asp:BoundColumn DataField="UsuLogin" HeaderText="Login" />
        <asp:BoundColumn DataField="UsuNome" HeaderText="Nome" />
        <asp:BoundColumn Visible="False" />
        <asp:BoundColumn DataField="PerDescricao" HeaderText="Perfil" />
      </Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
