<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadFuncionario" %>
<html>
<head><title>Funcionários</title></head>
<body>
<form id="Form1" runat="server">
  <h3>Funcionários</h3>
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
  <input type="hidden" id="edttcadcodigo" runat="server" value="2" />
  <p>Cadastro: <asp:Label ID="lblalucodigo" runat="server" /> Funcionário: <asp:Label ID="lblFunCodigo" runat="server" />
    Data cadastro: <asp:Label ID="lblDataCadastro" runat="server" /><br />
    Nome: <asp:TextBox ID="edtAluNome" runat="server" />
    Nascimento: <asp:TextBox ID="edtAluDataNasc" runat="server" />
    CPF: <asp:TextBox ID="edtAluCPF" runat="server" /> RG: <asp:TextBox ID="edtAluRG" runat="server" /><br />
    E-mail: <asp:TextBox ID="edtAluEmail" runat="server" /> Home page: <asp:TextBox ID="edtAluHomePage" runat="server" /><br />
    Fone res.: <asp:TextBox ID="edtAluDDDFoneRes" runat="server" Columns="3" /><asp:TextBox ID="edtAluFoneRes" runat="server" />
    Fone com.: <asp:TextBox ID="edtAluDDDFoneCom" runat="server" Columns="3" /><asp:TextBox ID="edtAluFoneCom" runat="server" />
    Fax: <asp:TextBox ID="edtAluDDDFax" runat="server" Columns="3" /><asp:TextBox ID="edtAluFoneFax" runat="server" />
    Celular: <asp:TextBox ID="edtAluDDDCel" runat="server" Columns="3" /><asp:TextBox ID="edtAluCelular" runat="server" /><br />
    Contato: <asp:TextBox ID="edtAluNomeContato" runat="server" />
    Fone: <asp:TextBox ID="edtAluDDDFoneContato" runat="server" Columns="3" /><asp:TextBox ID="edtAluFoneContato" runat="server" /><br />
    Tipo: <asp:DropDownList ID="lstTFuCodigo" runat="server" /> Função: <asp:TextBox ID="edtFunFuncao" runat="server" />
    Admissão: <asp:TextBox ID="edtFunDataAdmissao" runat="server" />
    Desligamento: <asp:TextBox ID="edtFunDataDesligamento" runat="server" /><br />
    Carteira de trabalho: <asp:TextBox ID="edtFunCartTrabalho" runat="server" />
    Título de eleitor: <asp:TextBox ID="edtFunTitEleitor" runat="server" /> Zona: <asp:TextBox ID="edtFunZona" runat="server" />
    CNH: <asp:TextBox ID="edtFunCNH" runat="server" /><br />
    Dados adicionais: <asp:TextBox ID="edtFunDadosAdicionais" runat="server" />
    <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem>
    </asp:RadioButtonList></p>
  <asp:Label ID="lblstatus" runat="server" />
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE">
    <Columns>
      <asp:BoundColumn DataField="AluCodigo" HeaderText="Cadastro" />
      <asp:BoundColumn DataField="FunCodigo" HeaderText="Funcionário" />
      <asp:BoundColumn DataField="AluNome" HeaderText="Nome" />
      <asp:BoundColumn DataField="TfuDescricao" HeaderText="Tipo" />
      <asp:BoundColumn DataField="FunFuncao" HeaderText="Função" />
      <asp:ButtonColumn CommandName="Select" Text="Selecionar" />
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
