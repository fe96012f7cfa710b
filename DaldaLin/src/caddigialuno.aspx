<%@ Page AutoEventWireup="false" Inherits="DaldaLin.cadAlunoDigitalizacao" %>
<html>
<head><title>Documentos do Aluno</title></head>
<body>
<form id="Form1" runat="server">
  <h3>Documentos do aluno <asp:Label ID="LBLALUCODIGO" runat="server" /></h3>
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
  <asp:TextBox ID="edtflagincatu" runat="server" style="display:none" />
  <p>Tipo: <asp:DropDownList ID="lstTipo" runat="server" /> Observação: <asp:TextBox ID="edtEndObs" runat="server" /></p>
</form>
</body>
</html>
