<%@ Page AutoEventWireup="false" Inherits="DaldaLin.baixatitulo" %>
<html>
<head><title>Baixa de títulos</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Baixa de títulos</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" /></p>
  <asp:Panel ID="PanelPesquisa" runat="server">
    <p>Movimento <asp:DropDownList ID="lsttipomovimento" runat="server"><asp:ListItem Value="0">Todos</asp:ListItem><asp:ListItem Value="1">A receber</asp:ListItem><asp:ListItem Value="2">A pagar</asp:ListItem></asp:DropDownList> Classificação <asp:DropDownList ID="lstPesClassificacao" runat="server" /> Descrição <asp:DropDownList ID="lstPesDescricao" runat="server" /> Forma de pagamento <asp:DropDownList ID="lstFpgPesquisa" runat="server" /> Conta <asp:DropDownList ID="lstPesConta" runat="server" /></p>
    <p>Valor <asp:DropDownList ID="lsttipovalor" runat="server"><asp:ListItem Value="0">Qualquer</asp:ListItem><asp:ListItem Value="=">Igual a</asp:ListItem><asp:ListItem Value=">">Maior que</asp:ListItem><asp:ListItem Value="<">Menor que</asp:ListItem></asp:DropDownList> <asp:TextBox ID="edtPEsValor" runat="server" /> Pago <asp:DropDownList ID="lstpespagefetuado" runat="server"><asp:ListItem Value="0">Todos</asp:ListItem><asp:ListItem Value="S">Sim</asp:ListItem><asp:ListItem Value="N">Não</asp:ListItem></asp:DropDownList></p>
    <p>Vencimento de <asp:TextBox ID="EDTDTVENCINICIAL" runat="server" /> a <asp:TextBox ID="EDTDTVENCFINAL" runat="server" /> Pagamento de <asp:TextBox ID="EDTDTPAGINICIAL" runat="server" /> a <asp:TextBox ID="EDTDTPAGFINAL" runat="server" /></p>
    <p>Cancelamento de <asp:TextBox ID="EDTDTCANCINICIAL" runat="server" /> a <asp:TextBox ID="EDTDTCANCFINAL" runat="server" /> Conciliação de <asp:TextBox ID="edtdtconciliacaoini" runat="server" /> a <asp:TextBox ID="edtdtconciliacaofim" runat="server" /> <asp:Button ID="Button1" runat="server" Text="Buscar" /></p>
  </asp:Panel>
  <p><asp:Button ID="btnalterargrid" runat="server" Text="Alterar" /> <asp:Button ID="btnSalvarGrid" runat="server" Text="Salvar" /></p>
  <asp:Panel ID="pnlVisualizar" runat="server">
    <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False">
      <Columns><asp:BoundColumn DataField="MovCodigo" HeaderText="Código" /><asp:BoundColumn DataField="Tipo" HeaderText="Movimento" /><asp:BoundColumn DataField="Vencimento" HeaderText="Vencimento" /><asp:BoundColumn DataField="Descricao" HeaderText="Descrição" /><asp:BoundColumn DataField="Nome" HeaderText="Pessoa" /><asp:BoundColumn DataField="Valor" HeaderText="Valor" DataFormatString="{0:N2}" /><asp:BoundColumn DataField="Pagamento" HeaderText="Pagamento" /><asp:BoundColumn DataField="Conciliacao" HeaderText="Conciliação" /><asp:BoundColumn DataField="Baixa" HeaderText="Pago" /></Columns>
    </asp:DataGrid>
  </asp:Panel>
  <asp:Panel ID="pnlAlterar" runat="server">
    <asp:DataGrid ID="dgalterar" runat="server" AutoGenerateColumns="False">
      <Columns><asp:BoundColumn DataField="MovCodigo" HeaderText="Código" /><asp:BoundColumn DataField="Tipo" HeaderText="Movimento" /><asp:BoundColumn DataField="Vencimento" HeaderText="Vencimento" /><asp:BoundColumn DataField="Descricao" HeaderText="Descrição" /><asp:BoundColumn DataField="Valor" HeaderText="Valor" DataFormatString="{0:N2}" />
        <asp:TemplateColumn HeaderText="Pagamento"><ItemTemplate><asp:TextBox ID="edtgriddtpag" runat="server" /></ItemTemplate></asp:TemplateColumn>
        <asp:TemplateColumn HeaderText="Conciliação"><ItemTemplate><asp:TextBox ID="edtgriddtconc" runat="server" /></ItemTemplate></asp:TemplateColumn>
        <asp:TemplateColumn HeaderText="Pago"><ItemTemplate><asp:DropDownList ID="lstgriddtpag" runat="server"><asp:ListItem Value="S">Sim</asp:ListItem><asp:ListItem Value="N">Não</asp:ListItem></asp:DropDownList></ItemTemplate></asp:TemplateColumn></Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
