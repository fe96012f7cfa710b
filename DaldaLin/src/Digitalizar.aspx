<%@ Page AutoEventWireup="false" Inherits="DaldaLin.Digitalizar" %>
<html>
<head><title>Digitalização de documentos</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
  <h2>Digitalização de documentos</h2>
  <p><asp:Button ID="btnIncluir" runat="server" Text="Incluir" OnClick="btnIncluirClick" /> <asp:Button ID="btnAlterar" runat="server" Text="Alterar" OnClick="btnAlterarClick" /> <asp:Button ID="btnExcluir" runat="server" Text="Excluir" OnClick="btnExcluirClick" /> <asp:Button ID="btnSalvar" runat="server" Text="Salvar" OnClick="btnSalvarClick" /> <asp:Button ID="btnCancelar" runat="server" Text="Cancelar" OnClick="btnCancelarClick" /> <asp:Button ID="btnPesquisar" runat="server" Text="Pesquisar" OnClick="btnPesquisarClick" />
    | <asp:Button ID="btnvoltar" runat="server" Text="Voltar" /> <asp:Button ID="btndigitalizar" runat="server" Text="Digitalizar" /> <asp:Button ID="btnSair" runat="server" Text="Sair" OnClick="gotosair" /></p>
  <p>Movimento <asp:TextBox ID="edtMovcodigo" runat="server" /> Código <asp:Label ID="lblimgcodigo" runat="server" /> <asp:Label ID="lblstatus" runat="server" />
    <asp:TextBox ID="edtflagincatu" runat="server" style="display:none" /><asp:TextBox ID="edtcaminhovoltar" runat="server" style="display:none" /><asp:TextBox ID="edtPathPreview" runat="server" style="display:none" /></p>
  <asp:Panel ID="pnlimagem" runat="server">
    <p>Arquivo <input type="file" id="filUpload" runat="server" onchange="var n = this.value.split(/[\\/]/).pop(); document.getElementById('edtOpeCaminho').value = n; document.getElementById('edtExtensao').value = n.split('.').pop();" /></p>
  </asp:Panel>
  <asp:Panel ID="PanelArmazenar" runat="server">
    <p>Nome <asp:TextBox ID="edtOpeCaminho" runat="server" /> Extensão <asp:TextBox ID="edtExtensao" runat="server" /> Descrição <asp:TextBox ID="edtdescricao" runat="server" /> <asp:Button ID="btnArmazenar" runat="server" Text="Armazenar" /></p>
  </asp:Panel>
  <asp:Panel ID="PnlAlterar" runat="server">
    <asp:DataGrid ID="DgConsulta" runat="server" AutoGenerateColumns="False">
      <Columns><asp:BoundColumn DataField="MovCodigo" HeaderText="Movimento" /><asp:BoundColumn DataField="ImovPath" HeaderText="Arquivo" /><asp:BoundColumn DataField="ImovCodigo" HeaderText="Código" /><asp:BoundColumn DataField="ImovDescricao" HeaderText="Descrição" /><asp:BoundColumn DataField="Extensao" HeaderText="Tipo" /><asp:ButtonColumn CommandName="Select" Text="Abrir" /></Columns>
    </asp:DataGrid>
    <p><asp:Image ID="ImgPreview" runat="server" AlternateText="Abrir o arquivo" onclick="window.open(document.getElementById('edtPathPreview').value)" /></p>
  </asp:Panel>
</form>
</body>
</html>
