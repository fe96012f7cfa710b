<%@ Page AutoEventWireup="false" Inherits="DaldaLin.cadCurso" %>
<html>
<head><title>Cursos</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Cursos</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" />
    <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" />
    <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" />
    <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" />
    <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" />
    <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" /></p>
  <p><asp:Label ID="lblstatus" runat="server" /><asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /></p>
  <p>Código <asp:Label ID="lblCurCodigo" runat="server" /> Cadastro <asp:Label ID="lblDataCadastro" runat="server" /></p>
  <p>Curso <asp:TextBox ID="edtDescricao" runat="server" /> Carga horária <asp:TextBox ID="edtCargaHoraria" runat="server" /></p>
  <p>Situação <asp:RadioButtonList ID="rdbCurFlagSituacao" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal"><asp:ListItem Value="A" Selected="True">Ativo</asp:ListItem><asp:ListItem Value="I">Inativo</asp:ListItem></asp:RadioButtonList></p>
  <asp:DataGrid ID="DgPesquisa" runat="server" AutoGenerateColumns="False" OnItemCommand="RetornacLIENTE"><Columns>
    <asp:BoundColumn DataField="CurCodigo" HeaderText="Código" /><asp:BoundColumn DataField="CurDescricao" HeaderText="Curso" /><asp:BoundColumn DataField="CurCargaHR" HeaderText="Carga horária" /><asp:BoundColumn DataField="CurDataCadastro" HeaderText="Cadastro" /><asp:BoundColumn DataField="FlagSituacao" HeaderText="Situação" />
    <asp:ButtonColumn Text="Abrir" CommandName="Select" /></Columns></asp:DataGrid>
</form>
</body>
</html>
