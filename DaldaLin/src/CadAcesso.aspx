<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAcesso" %>
<html>
<head><title>Permissões de Acesso</title></head>
<body>
<form id="Form1" runat="server">
  <asp:Button ID="btnAcesso" runat="server" Text="Acesso" OnClick="gotoAcesso" />
  <asp:Button ID="btnPerfil" runat="server" Text="Perfil" OnClick="gotoPerfil" />
  <asp:Button ID="btnUsuario" runat="server" Text="Usuário" OnClick="gotoUsuario" />
  <h2><asp:Label ID="lblTitulo" runat="server" Text="Permissões de Acesso" /></h2>
  <p><asp:Label ID="lblUsuario" runat="server" Text="Usuário:" /> <asp:Label ID="lblusuariologado" runat="server" />
    <asp:Label ID="lblPerfil" runat="server" Text="Perfil:" /> <asp:Label ID="lblperfillogado" runat="server" /></p>
  <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
  <asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
  <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
  <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
  <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
  <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
  <asp:Button ID="btnSair" runat="server" Text="Sair" OnClick="gotoSair" />
  <p><asp:Label ID="lblstatus" runat="server" /></p>
  <asp:Panel ID="pnlCadastro" runat="server">
    <p><asp:Label ID="lbllstPerfil" runat="server" Text="Perfil" /> <asp:DropDownList ID="lstperfil" runat="server" AutoPostBack="True" />
      <asp:Label ID="lblModulo" runat="server" Text="Módulo" />
      <asp:DropDownList ID="lstmodulo" runat="server" AutoPostBack="True">
        <asp:ListItem Value="ACE">Controle de Acesso</asp:ListItem>
        <asp:ListItem Value="CAD">Cadastros Gerais</asp:ListItem>
        <asp:ListItem Value="PES">Pessoas</asp:ListItem>
        <asp:ListItem Value="FIN">Financeiro</asp:ListItem>
        <asp:ListItem Value="REL">Relatórios</asp:ListItem>
      </asp:DropDownList></p>
    <p><asp:Label ID="lblInclusao" runat="server" Text="Inclusão" />
      <asp:DropDownList ID="lstinc" runat="server" AutoPostBack="True"><asp:ListItem Value=" " Text=" " /><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList>
      <asp:Label ID="lblAlteracao" runat="server" Text="Alteração" />
      <asp:DropDownList ID="lstalt" runat="server" AutoPostBack="True"><asp:ListItem Value=" " Text=" " /><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList>
      <asp:Label ID="lblPesquisa" runat="server" Text="Consulta" />
      <asp:DropDownList ID="lstcon" runat="server" AutoPostBack="True"><asp:ListItem Value=" " Text=" " /><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList>
      <asp:Label ID="lblExclusao" runat="server" Text="Exclusão" />
      <asp:DropDownList ID="lstexc" runat="server" AutoPostBack="True"><asp:ListItem Value=" " Text=" " /><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList>
      <asp:Label ID="lblTela" runat="server" Text="Tela" />
      <asp:DropDownList ID="lsttela" runat="server" AutoPostBack="True"><asp:ListItem Value=" " Text=" " /><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList></p>
    <p><asp:CheckBox ID="chkNegarPermissoes" runat="server" Text="Negar todas" AutoPostBack="True" OnCheckedChanged="atualizacheckedNegar" />
      <asp:CheckBox ID="chkPermitirTodas" runat="server" Text="Permitir todas" AutoPostBack="True" OnCheckedChanged="atualizacheckedPermitir" />
      <asp:CheckBox ID="chkIncluirTelas" runat="server" Text="Incluir telas do módulo" AutoPostBack="True" OnCheckedChanged="atualizacheckedIncluir" /></p>
  </asp:Panel>
  <input type="hidden" id="edtFlagIncAtu" runat="server" />
  <asp:Panel ID="PanelGrid" runat="server">
    <asp:Label ID="lblTituloResultado" runat="server" Text="Telas do perfil" />
    <asp:DataGrid ID="dgConsulta" runat="server" AutoGenerateColumns="False">
      <Columns>
        <asp:EditCommandColumn EditText="Editar" UpdateText="Gravar" CancelText="Cancelar" />
        <asp:TemplateColumn HeaderText="Código">
          <ItemTemplate><%# Eval("FunCodigo") %></ItemTemplate>
          <EditItemTemplate><asp:TextBox ID="edtNomeTela" runat="server" Text='<%# Eval("FunCodigo") %>' /></EditItemTemplate>
        </asp:TemplateColumn>
        <asp:BoundColumn DataField="FunDescricao" HeaderText="Descrição" ReadOnly="True" />
        <asp:TemplateColumn HeaderText="Inclusão">
          <ItemTemplate><%# Eval("Inclusao") %></ItemTemplate>
          <EditItemTemplate><asp:DropDownList ID="lstSimNao1" runat="server" SelectedValue='<%# Eval("Inclusao") %>'><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList></EditItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn HeaderText="Alteração">
          <ItemTemplate><%# Eval("Alteracao") %></ItemTemplate>
          <EditItemTemplate><asp:DropDownList ID="lstSimNao2" runat="server" SelectedValue='<%# Eval("Alteracao") %>'><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList></EditItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn HeaderText="Consulta">
          <ItemTemplate><%# Eval("Consulta") %></ItemTemplate>
          <EditItemTemplate><asp:DropDownList ID="lstSimNao3" runat="server" SelectedValue='<%# Eval("Consulta") %>'><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList></EditItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn HeaderText="Exclusão">
          <ItemTemplate><%# Eval("Exclusao") %></ItemTemplate>
          <EditItemTemplate><asp:DropDownList ID="lstSimNao4" runat="server" SelectedValue='<%# Eval("Exclusao") %>'><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList></EditItemTemplate>
        </asp:TemplateColumn>
        <asp:TemplateColumn HeaderText="Tela">
          <ItemTemplate><%# Eval("Tela") %></ItemTemplate>
          <EditItemTemplate><asp:DropDownList ID="lstSimNao5" runat="server" SelectedValue='<%# Eval("Tela") %>'><asp:ListItem Value="T" Text="Sim" /><asp:ListItem Value="F" Text="Não" /></asp:DropDownList></EditItemTemplate>
        </asp:TemplateColumn>
      </Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
