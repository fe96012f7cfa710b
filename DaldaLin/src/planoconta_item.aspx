<%@ Page AutoEventWireup="false" Inherits="DaldaLin.PlanoContaItens" %>
<html>
<head><title>Itens do plano de contas</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Itens do plano de contas <asp:Label ID="lblplccodigo" runat="server" /></h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
    | <asp:Button ID="btnPlano" runat="server" Text="Plano" /> <asp:Button ID="BtnItens" runat="server" Text="Itens" /></p>
  <input type="hidden" id="edtflagincatu" runat="server" />
  <p>Item <asp:Label ID="lblpcicodigo" runat="server" /> <asp:Label ID="lblstatus" runat="server" /></p>
  <p>Classificação <asp:DropDownList ID="lstClsDescricao" runat="server" AutoPostBack="True" /> Descrição <asp:DropDownList ID="lstTicDescricao" runat="server" /></p>
  <p>Forma de pagamento <asp:DropDownList ID="lstFpgCodigo" runat="server" /> Funcionário <asp:DropDownList ID="lstfuncodigo" runat="server" /></p>
  <p>Valor <asp:TextBox ID="edtVlrTotal" runat="server" /></p>
  <asp:RadioButtonList ID="rdbsituacao" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem></asp:RadioButtonList>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE">
    <Columns><asp:BoundColumn DataField="PciCodigo" HeaderText="Código" /><asp:ButtonColumn CommandName="Select" DataTextField="TicDescricao" HeaderText="Descrição" /><asp:BoundColumn DataField="FpgDescricao" HeaderText="Forma" /><asp:BoundColumn DataField="AluNome" HeaderText="Funcionário" /><asp:BoundColumn DataField="PciValor" HeaderText="Valor" DataFormatString="{0:N2}" /><asp:BoundColumn DataField="FlagSituacao" HeaderText="Situação" /></Columns>
  </asp:DataGrid>
</form>
</body>
</html>
