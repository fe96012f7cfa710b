<%@ Page AutoEventWireup="false" Inherits="DaldaLin.PlanoConta" %>
<html>
<head><title>Plano de contas</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Plano de contas</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
    | <asp:Button ID="btnPlano" runat="server" Text="Plano" /> <asp:Button ID="BtnItens" runat="server" Text="Itens" /></p>
  <input type="hidden" id="edtflagincatu" runat="server" />
  <asp:Panel ID="pnlPlcCOnta" runat="server">
    <p>Código <asp:Label ID="lblPlcCodigo" runat="server" /> Cadastro <asp:Label ID="lbldatacadastro" runat="server" /></p>
    <p>Descrição <asp:TextBox ID="edtDescricao" runat="server" /></p>
    <p>Conta <asp:DropDownList ID="lstconta" runat="server" /> Movimento <asp:DropDownList ID="lsttipomovimento" runat="server"><asp:ListItem Value="1">A receber</asp:ListItem><asp:ListItem Value="2">A pagar</asp:ListItem></asp:DropDownList></p>
    <p>Dia para vencimento <asp:TextBox ID="edtdiavencimenento" runat="server" /> Ano de vigência <asp:TextBox ID="edtanovigencia" runat="server" /></p>
    <p>Mês inicial <asp:DropDownList ID="lstmesini" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList> final <asp:DropDownList ID="lstmesfim" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem Selected="True">12</asp:ListItem></asp:DropDownList></p>
    <p>Observações <asp:TextBox ID="edtObservacoes" runat="server" TextMode="MultiLine" /></p>
    <asp:RadioButtonList ID="rdbFlagSituacao" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem></asp:RadioButtonList>
  </asp:Panel>
  <asp:Panel ID="pnlPesquisa" runat="server">
    <p>Nome <asp:TextBox ID="edtPesNomePlanoConta" runat="server" /> Ano <asp:TextBox ID="edtpesano" runat="server" /> Mês de <asp:DropDownList ID="lstpesmesini" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem></asp:DropDownList> a <asp:DropDownList ID="lstpesmesfim" runat="server"><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem><asp:ListItem>8</asp:ListItem><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem Selected="True">12</asp:ListItem></asp:DropDownList></p>
    <p>Conta <asp:DropDownList ID="lstPesConta" runat="server" /> Movimento <asp:DropDownList ID="lstpestipomovimento" runat="server"><asp:ListItem Value="0">Todos</asp:ListItem><asp:ListItem Value="1">A receber</asp:ListItem><asp:ListItem Value="2">A pagar</asp:ListItem></asp:DropDownList> <asp:Button ID="Button1" runat="server" Text="Buscar" /></p>
    <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE">
      <Columns><asp:BoundColumn DataField="PlcCodigo" HeaderText="Código" /><asp:ButtonColumn CommandName="Select" DataTextField="PlcDescricao" HeaderText="Descrição" /><asp:BoundColumn DataField="PlcAno" HeaderText="Ano" /><asp:BoundColumn DataField="MesIni" HeaderText="De" /><asp:BoundColumn DataField="MesFim" HeaderText="A" /><asp:BoundColumn DataField="TmoDescricao" HeaderText="Movimento" /></Columns>
    </asp:DataGrid>
  </asp:Panel>
</form>
</body>
</html>
