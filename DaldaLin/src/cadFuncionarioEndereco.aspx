<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadFuncionarioEndereco" %>
<html>
<head><title>Endereços do Funcionário</title></head>
<body>
<form id="Form1" runat="server">
  <h3>Endereços do Funcionário <asp:Label ID="LBLALUCODIGO" runat="server" Text="0" /></h3>
  <asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
  <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
  <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
  <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
  <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
  <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
  |
  <asp:Button ID="btnFuncionario" runat="server" Text="Funcionário" OnClick="gotoFuncionario" />
  <asp:Button ID="btnEndereco" runat="server" Text="Endereço" OnClick="gotoEndereco" />
  <asp:TextBox ID="edtflagincatu" runat="server" style="display:none" />
  <p>Código: <asp:Label ID="lblendcodigo" runat="server" />
    Tipo: <asp:DropDownList ID="lstTenCodigo" runat="server" />
    CEP: <asp:TextBox ID="edtEndCEP" runat="server" /><br />
    Rua: <asp:TextBox ID="edtEndRua" runat="server" />
    Complemento: <asp:TextBox ID="edtEndComplemento" runat="server" />
    Bairro: <asp:TextBox ID="edtEndBairro" runat="server" /><br />
    Cidade: <asp:TextBox ID="edtEndCidade" runat="server" />
    UF: <asp:TextBox ID="edtEndUF" runat="server" MaxLength="2" />
    País: <asp:TextBox ID="edtEndPais" runat="server" /><br />
    Referência: <asp:TextBox ID="edtEndReferencia" runat="server" />
    Obs: <asp:TextBox ID="edtEndObs" runat="server" />
    <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem>
    </asp:RadioButtonList></p>
  <asp:Label ID="lblstatus" runat="server" />
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE">
    <Columns>
      <asp:BoundColumn DataField="EndCodigo" HeaderText="Código" />
      <asp:BoundColumn DataField="TenDescricao" HeaderText="Tipo" />
      <asp:BoundColumn DataField="EndRua" HeaderText="Rua" />
      <asp:BoundColumn DataField="EndCidade" HeaderText="Cidade" />
      <asp:BoundColumn DataField="EndCep" HeaderText="CEP" />
      <asp:ButtonColumn CommandName="Select" Text="Selecionar" />
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
