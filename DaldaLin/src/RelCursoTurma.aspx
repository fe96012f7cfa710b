<%@ Page AutoEventWireup="false" Inherits="DaldaLin.RelCursoTurma" %>
<html>
<head><title>Alunos por Curso e Turma</title></head>
<body>
<form id="Form1" runat="server">
  <h2>Alunos por Curso e Turma</h2>
  <p>Curso <asp:DropDownList ID="lstCurDescricao" runat="server" AutoPostBack="True" /></p>
  <p>Turma <asp:DropDownList ID="lstTurCodigo" runat="server" /></p>
  <p>Exportar como <asp:DropDownList ID="lstTipoExportacao" runat="server"><asp:ListItem Value=".pdf">PDF</asp:ListItem><asp:ListItem Value=".doc">Word</asp:ListItem><asp:ListItem Value=".xls">Excel</asp:ListItem></asp:DropDownList>
    <asp:Button ID="btnImprimir" runat="server" Text="Imprimir" /></p>
</form>
</body>
</html>
