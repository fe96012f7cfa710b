<%@ Page AutoEventWireup="false" Inherits="RenvoDex.index" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<html><head><meta name="viewport" content="width=device-width" /><title>RenvoDex</title></head><body>
<mobile:Form id="frmLogin" runat="server">
  <mobile:Label id="lblTitulo1" runat="server" Text="RenvoDex" /><br />
  <mobile:Label id="lblLogin" runat="server" Text="Login:" /><br />
  <mobile:TextBox id="edtLogin" runat="server" /><br />
  <mobile:Label id="lblSenha" runat="server" Text="Senha:" /><br />
  <mobile:TextBox id="edtSenha" runat="server" Password="True" /><br />
  <mobile:Command id="cmdLogin" runat="server" Text="Entrar" /><br />
  <mobile:Label id="lblErro1" runat="server" />
</mobile:Form>
<mobile:Form id="frmMenuPrincipal" runat="server">
  <mobile:Label id="lblTitulo2" runat="server" Text="RenvoDex" /><br />
  <mobile:Label id="lblNome" runat="server" /><br />
  <mobile:Label id="lblMsg1" runat="server" Text="Selecione uma opção:" /><br />
  <mobile:List id="lstMenuPrincipal" runat="server">
    <Item Text="Saldo atual das contas" Value="0" />
    <Item Text="Balancete anual" Value="1" />
  </mobile:List>
</mobile:Form>
<mobile:Form id="frmMenuSaldo" runat="server">
  <mobile:Label id="menusaldoatual" runat="server" Text="Saldo atual" /><br />
  <mobile:Label id="selecione" runat="server" Text="Contas bancárias:" /><br />
  <mobile:ObjectList id="dgContas" runat="server" /><br />
  <mobile:Command id="btnvoltarprincipal" runat="server" Text="Voltar" />
</mobile:Form>
<mobile:Form id="frmBalanceteMenu" runat="server">
  <mobile:Label id="Label1" runat="server" Text="Balancete anual" /><br />
  <mobile:Label id="Label2" runat="server" Text="Ano:" /><br />
  <mobile:TextBox id="edtano" runat="server" /><br />
  <mobile:Label id="Label3" runat="server" Text="Conta:" /><br />
  <mobile:TextBox id="edtconta" runat="server" /><br />
  <mobile:Command id="btnpesquisar" runat="server" Text="Pesquisar" /><br />
  <mobile:Command id="Command1" runat="server" Text="Voltar" />
</mobile:Form>
<mobile:Form id="frmrelbalancete" runat="server">
  <mobile:Label id="Label4" runat="server" Text="Balancete anual" /><br />
  <mobile:ObjectList id="dgbalancete" runat="server" /><br />
  <mobile:Command id="Command2" runat="server" Text="Voltar" />
</mobile:Form>
</body></html>
