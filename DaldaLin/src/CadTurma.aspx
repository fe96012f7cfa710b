<%@ Page AutoEventWireup="false" Inherits="DaldaLin.CadTurma" %>
<html>
<head><title>Turmas</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Turmas</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lblTurCodigo" runat="server" /></p>
  <p>Curso <asp:DropDownList ID="lstCurCodigo" runat="server" /></p>
  <p>Turma <asp:TextBox ID="edtTurDescricao" runat="server" /></p>
  <p>Período <asp:DropDownList ID="lstTurPeriodo" runat="server"><asp:ListItem Value="1">Manhã</asp:ListItem><asp:ListItem Value="2">Tarde</asp:ListItem><asp:ListItem Value="3">Noite</asp:ListItem></asp:DropDownList></p>
  <p>Situação <asp:RadioButtonList ID="rdbTurFlagSituacao" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal"><asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem></asp:RadioButtonList></p>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE"><Columns>
    <asp:BoundColumn DataField="TurCodigo" HeaderText="Código" /><asp:BoundColumn DataField="TurDescricao" HeaderText="Turma" /><asp:BoundColumn DataField="CurDescricao" HeaderText="Curso" /><asp:BoundColumn DataField="FlagSituacao" HeaderText="Situação" />
    <asp:ButtonColumn Text="Abrir" CommandName="Select" /></Columns></asp:DataGrid>
</form>
</body>
</html>
