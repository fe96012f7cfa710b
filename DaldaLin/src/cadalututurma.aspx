<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAluTurma" %>
<html>
<head><title>Matrícula</title></head>
<body>
<form id="Form1" runat="server">
  <h3>Matrícula do aluno <asp:Label ID="lblalucodigo" runat="server" /> <asp:Label ID="lblAluNome" runat="server" /></h3>
  <asp:Label ID="lblalucodigovisible" runat="server" Text="Código do aluno:" />
  <asp:TextBox ID="edtalucodigo" runat="server" AutoPostBack="True" />
  <asp:HyperLink ID="hplink" runat="server" NavigateUrl="cadaluno.aspx?pesquisa=0" Text="Pesquisar aluno" /><br />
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
  <input type="hidden" id="edtaltcodigo" runat="server" /><input type="hidden" id="Edtreccodigo" runat="server" />
  <input type="hidden" id="edtmovcodigo" runat="server" /><input type="hidden" id="edtmovobservacoes" runat="server" />
  <input type="hidden" id="edtMovVlrJuros" runat="server" /><input type="hidden" id="edtMovVlrEncargos" runat="server" />
  <input type="hidden" id="edtMovVlrDesconto" runat="server" />
  <p>Matrícula: <asp:Label ID="lblAltCodigo" runat="server" /> Título a receber: <asp:Label ID="lblRecCodigo" runat="server" />
    Cadastro: <asp:Label ID="lbldatacadastro" runat="server" /><br />
    Curso: <asp:DropDownList ID="lstCurDescricao" runat="server" AutoPostBack="True" />
    Turma: <asp:DropDownList ID="lstTurCodigo" runat="server" /> <asp:Label ID="lblperiodo" runat="server" /><br />
    Responsável comercial: <asp:DropDownList ID="lstFunCodigo" runat="server" />
    Forma de pagamento: <asp:DropDownList ID="lstFpgCodigo" runat="server" />
    Conta: <asp:DropDownList ID="lstConta" runat="server" /><br />
    Valor: <asp:TextBox ID="edtRecVlrTotalRecebido" runat="server" />
    Vencimento: <asp:TextBox ID="edtRecDtVencimento" runat="server" />
    Pago: <asp:Label ID="lblpgtefetuado" runat="server" /> Pagamento: <asp:Label ID="lbldtpag" runat="server" />
    Conciliação: <asp:Label ID="lbldtconciliacao" runat="server" /> Cancelamento: <asp:Label ID="lbldtcancelamento" runat="server" />
    <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem>
    </asp:RadioButtonList></p>
  <asp:Label ID="lblstatus" runat="server" />
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE">
    <Columns>
      <asp:BoundColumn DataField="AltCodigo" HeaderText="Matrícula" />
      <asp:BoundColumn DataField="AluNome" HeaderText="Aluno" />
      <asp:BoundColumn DataField="CurDescricao" HeaderText="Curso" />
      <asp:BoundColumn DataField="TurDescricao" HeaderText="Turma" />
      <asp:BoundColumn DataField="MovValor" HeaderText="Valor" DataFormatString="{0:N2}" />
      <asp:BoundColumn DataField="MovDtVencimento" HeaderText="Vencimento" />
      <asp:BoundColumn DataField="MovFlagBaixa" HeaderText="Pago" />
      <asp:ButtonColumn CommandName="Select" Text="Selecionar" />
    </Columns>
  </asp:DataGrid>
</form>
</body>
</html>
