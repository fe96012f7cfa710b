<%@ Page AutoEventWireup="false" Inherits="DaldaLin.top" %>
<html>
<head><title>Menu</title><base target="main" /></head>
<body>
<b>DaldaLin</b> &nbsp; <a href="Principal.aspx">Início</a>
<br />Acesso:
<a href="CadAcesso.aspx">Permissões</a> | <a href="CadAcessoPerfil.aspx">Perfis</a> | <a href="CadAcessoUsuario.aspx">Usuários</a> | <a href="CadAcessoMenu.aspx">Menu de acesso</a>
<br />Cadastros:
<a href="CadBanco.aspx">Bancos</a> | <a href="CadAgencia.aspx">Agências</a> | <a href="cadContaBanco.aspx">Contas</a> | <a href="cadtipoconta.aspx">Tipo conta</a> | <a href="CadClassificacao.aspx">Classificações</a> | <a href="CadDescricaoTitulo.aspx">Descrição de títulos</a> | <a href="CadTipoEndereco.aspx">Tipos de endereço</a> | <a href="CadTipoFuncionario.aspx">Tipos de funcionário</a> | <a href="cadCurso.aspx">Cursos</a> | <a href="CadTurma.aspx">Turmas</a>
<br />Pessoas:
<a href="cadaluno.aspx">Alunos</a> | <a href="cadfuncionariomenu.aspx">Funcionários (menu)</a> | <a href="CadFuncionario.aspx">Funcionários</a>
<br />Financeiro:
<a href="CadAReceber.aspx">Contas a receber</a> | <a href="cadapagar.aspx">Contas a pagar</a> | <a href="baixatitulo.aspx">Baixa de títulos</a> | <a href="PlanoConta.aspx">Plano de contas</a> | <a href="cadDespesaFixa.aspx">Despesas fixas</a> | <a href="cadarquivoretorno.aspx">Arquivo retorno</a>
<br />Relatórios:
<a href="RelBalanceteAnual.aspx">Balancete anual</a> | <a href="RelCursoTurma.aspx">Alunos por curso e turma</a> | <a href="relextrato.aspx">Extrato mensal</a> | <a href="relprevisao.aspx">Previsão</a> | <a href="relsimulacao.aspx">Simulação</a>
</body>
</html>
