<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAluno" %>
<html>
<head><title>Alunos</title></head>
<body>
<form id="Form1" runat="server">
  <h3>Alunos</h3>
  <asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
  <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
  <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
  <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
  <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
  <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
  |
  <asp:Button ID="btnAluno" runat="server" Text="Aluno" OnClick="gotoAluno" />
  <asp:Button ID="btnEndereco" runat="server" Text="Endereço" OnClick="gotoEndereco" />
  <asp:Button ID="btnMatricula" runat="server" Text="Matrícula" OnClick="gotoMatricula" />
  <asp:Button ID="btnPagamento" runat="server" Text="Pagamento" OnClick="gotoPagamentAluno" />
  <asp:Button ID="btnDigitalizar" runat="server" Text="Documentos" OnClick="gotoDigitalizar" />
  <input type="hidden" id="edtflagincatu" runat="server" /><input type="hidden" id="edttcadcodigo" runat="server" />
  <asp:Panel ID="panelCadastro" runat="server"><p>
    <asp:Label ID="lblCodigo" runat="server" Text="Código:" /> <asp:Label ID="lblAluCodigo" runat="server" />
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
    Fone: <asp:TextBox ID="edtAluDDDFoneContato" runat="server" Columns="3" /><asp:TextBox ID="edtAluFoneContato" runat="server" />
    <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem>
    </asp:RadioButtonList></p>
  </asp:Panel>
  <asp:Panel ID="panelPesquisa" runat="server"><p>
    Nome: <asp:TextBox ID="edtPesqCliNome" runat="server" /> CPF: <asp:TextBox ID="edtPesqCliCpfCnpj" runat="server" />
    Código: <asp:TextBox ID="edtPesqCliCodigo" runat="server" /><br />
    Curso: <asp:DropDownList ID="lstCurso" runat="server" AutoPostBack="True" /> Turma: <asp:DropDownList ID="lstturma" runat="server" />
    <asp:RadioButtonList ID="rdbFlagsituacaopesquisa" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="A" Selected="True">Ativos</asp:ListItem><asp:ListItem Value="I">Inativos</asp:ListItem>
    </asp:RadioButtonList>
    <asp:Button ID="btnLocalizar" runat="server" Text="Localizar" />
    Exportar como <asp:DropDownList ID="lstTipoExportacao" runat="server"><asp:ListItem Value=".pdf">PDF</asp:ListItem><asp:ListItem Value=".doc">Word</asp:ListItem><asp:ListItem Value=".xls">Excel</asp:ListItem></asp:DropDownList>
    <asp:Button ID="btnImprimir" runat="server" Text="Imprimir" /></p>
    <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornaCliente">
      <Columns>
        <asp:ButtonColumn CommandName="Select" DataTextField="AluNome" HeaderText="Nome" />
        <asp:BoundColumn DataField="AluCPF" HeaderText="CPF" />
        <asp:BoundColumn DataField="AluRG" HeaderText="RG" />
        <asp:BoundColumn DataField="AluDataNasc" HeaderText="Nascimento" />
        <asp:BoundColumn DataField="FlagSituacao" HeaderText="Situação" />
        <asp:BoundColumn DataField="AluCodigo" HeaderText="Código" />
      </Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
