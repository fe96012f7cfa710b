<%@ Page AutoEventWireup="false" Inherits="DaldaLin.Relprevisao" %>
<html>
<head><title>Previsão</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Previsão</h2>
  <p>Mês <asp:DropDownList ID="lstmes" runat="server"><asp:ListItem Value="1">Janeiro</asp:ListItem><asp:ListItem Value="2">Fevereiro</asp:ListItem><asp:ListItem Value="3">Março</asp:ListItem><asp:ListItem Value="4">Abril</asp:ListItem><asp:ListItem Value="5">Maio</asp:ListItem><asp:ListItem Value="6">Junho</asp:ListItem><asp:ListItem Value="7">Julho</asp:ListItem><asp:ListItem Value="8">Agosto</asp:ListItem><asp:ListItem Value="9">Setembro</asp:ListItem><asp:ListItem Value="10">Outubro</asp:ListItem><asp:ListItem Value="11">Novembro</asp:ListItem><asp:ListItem Value="12">Dezembro</asp:ListItem></asp:DropDownList> Ano <asp:TextBox ID="edtano" runat="server" /></p>
  <p>Conta <asp:DropDownList ID="lstconta" runat="server" /></p>
  <p>Movimento <asp:DropDownList ID="lsttipomovimento" runat="server"><asp:ListItem Value="1">Receitas</asp:ListItem><asp:ListItem Value="2">Despesas</asp:ListItem><asp:ListItem Value="3" Selected="True">Todos</asp:ListItem></asp:DropDownList></p>
  <p>Exportar como <asp:DropDownList ID="lstTipoExportacao" runat="server"><asp:ListItem Value=".pdf">PDF</asp:ListItem><asp:ListItem Value=".doc">Word</asp:ListItem><asp:ListItem Value=".xls">Excel</asp:ListItem></asp:DropDownList>
    <asp:Button ID="btnImprimir" runat="server" Text="Imprimir" /></p>
</form>
</body>
</html>
