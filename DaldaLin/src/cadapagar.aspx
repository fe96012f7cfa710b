<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadAPagar" %>
<html>
<head><title>Contas a pagar</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Contas a pagar</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
    | <asp:Button ID="btndigitalizar" runat="server" Text="Digitalizar" /> <asp:Label ID="lblstatus" runat="server" /></p>
  <input type="hidden" id="edtMovCodigo" runat="server" /><input type="hidden" id="edtflagincatu" runat="server" />
  <asp:Panel ID="pnlCadastro" runat="server">
    <p>Código <asp:Label ID="lblpagcodigo" runat="server" /> Cadastro <asp:Label ID="lbldatacadastro" runat="server" /></p>
    <p>Classificação <asp:DropDownList ID="lstClsDescricao" runat="server" AutoPostBack="True" /> Descrição <asp:DropDownList ID="lstTicDescricao" runat="server" /></p>
    <p>Forma de pagamento <asp:DropDownList ID="lstFpgCodigo" runat="server" /> Pessoa <asp:DropDownList ID="lstfuncodigo" runat="server" /> Conta <asp:DropDownList ID="lstconta" runat="server" /> Nota fiscal <asp:TextBox ID="EDTNOTAFISCAL" runat="server" /></p>
    <p>Vencimento <asp:TextBox ID="edtRecDtVencimento" runat="server" /> Pagamento <asp:TextBox ID="edtRecDtPagamento" runat="server" /> Cancelamento <asp:TextBox ID="edtRecDtCancelamento" runat="server" /> Conciliação <asp:TextBox ID="edtdtconciliacao" runat="server" /></p>
    <p>Valor <asp:TextBox ID="edtRecVlrTotalRecebido" runat="server" /> Juros <asp:TextBox ID="edtRecVlrJuros" runat="server" /> Encargos <asp:TextBox ID="edtRecVlrEncargos" runat="server" /> Desconto <asp:TextBox ID="edtRecVlrDesconto" runat="server" /></p>
    <p>Pago <asp:DropDownList ID="lstRecFlagBaixa" runat="server"><asp:ListItem Value="N">Não</asp:ListItem><asp:ListItem Value="S">Sim</asp:ListItem></asp:DropDownList></p>
    <p>Observações <asp:TextBox ID="edtRecObservacoes" runat="server" /></p>
    <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem></asp:RadioButtonList>
  </asp:Panel>
  <asp:Panel ID="PanelPesquisa" runat="server">
    <p>Classificação <asp:DropDownList ID="lstPesClassificacao" runat="server" AutoPostBack="True" /> Descrição <asp:DropDownList ID="lstPesDescricao" runat="server" /> Forma de pagamento <asp:DropDownList ID="lstFpgPesquisa" runat="server" /> Conta <asp:DropDownList ID="lstPesConta" runat="server" /></p>
    <p>Valor <asp:DropDownList ID="lsttipovalor" runat="server"><asp:ListItem Value="0">Qualquer</asp:ListItem><asp:ListItem Value="=">Igual a</asp:ListItem><asp:ListItem Value=">">Maior que</asp:ListItem><asp:ListItem Value="<">Menor que</asp:ListItem></asp:DropDownList> <asp:TextBox ID="edtPEsValor" runat="server" /> Pago <asp:DropDownList ID="lstpespagefetuado" runat="server"><asp:ListItem Value="0">Todos</asp:ListItem><asp:ListItem Value="S">Sim</asp:ListItem><asp:ListItem Value="N">Não</asp:ListItem></asp:DropDownList></p>
    <p>Vencimento de <asp:TextBox ID="EDTDTVENCINICIAL" runat="server" /> a <asp:TextBox ID="EDTDTVENCFINAL" runat="server" /> Pagamento de <asp:TextBox ID="EDTDTPAGINICIAL" runat="server" /> a <asp:TextBox ID="EDTDTPAGFINAL" runat="server" /> Cancelamento de <asp:TextBox ID="EDTDTCANCINICIAL" runat="server" /> a <asp:TextBox ID="EDTDTCANCFINAL" runat="server" /> <asp:Button ID="Button1" runat="server" Text="Buscar" /></p>
    <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE">
      <Columns><asp:BoundColumn DataField="MovCodigo" HeaderText="Código" /><asp:ButtonColumn CommandName="Select" DataTextField="Descricao" HeaderText="Descrição" /><asp:BoundColumn DataField="Vencimento" HeaderText="Vencimento" /><asp:BoundColumn DataField="Nome" HeaderText="Pessoa" /><asp:BoundColumn DataField="Valor" HeaderText="Valor" DataFormatString="{0:N2}" /><asp:BoundColumn DataField="Pagamento" HeaderText="Pagamento" /><asp:BoundColumn DataField="Baixa" HeaderText="Pago" /></Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
