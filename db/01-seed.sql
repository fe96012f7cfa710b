-- DaldaLin seed rows for a new install: the GESTOR profile and its user, the screens and their modules, GESTOR's
-- full access, and the fixed code tables that have no maintenance page.
SET NAMES utf8mb4 COLLATE utf8mb4_general_ci;

INSERT INTO sgperfil (PerCodigo, PerDescricao, NivCodigo, SnvCodigo, EstCodigo) VALUES ('1', 'GESTOR', 1, 1, 1);
INSERT INTO sgusuario (UsuLogin, UsuNome, UsuSenha, PerCodigo) VALUES ('ADMIN', 'Administrador', 'ADMIN', '1');

-- Screens: FunCodigo = .aspx file name in lower case without extension; ModCodigo as listed in 00-schema.sql.
INSERT INTO sgfuncao (FunCodigo, FunDescricao, ModCodigo) VALUES
 ('cadacesso',              'Permissões de Acesso',          'ACE'),
 ('cadacessomenu',          'Menu de Controle de Acesso',    'ACE'),
 ('cadacessoperfil',        'Perfis',                        'ACE'),
 ('cadacessousuario',       'Usuários',                      'ACE'),
 ('cadbanco',               'Bancos',                        'CAD'),
 ('cadagencia',             'Agências',                      'CAD'),
 ('cadcontabanco',          'Contas Bancárias',              'CAD'),
 ('cadtipoconta',           'Tipos de Conta',                'CAD'),
 ('cadclassificacao',       'Classificações',                'CAD'),
 ('caddescricaotitulo',     'Descrições de Título',          'CAD'),
 ('cadtipoendereco',        'Tipos de Endereço',             'CAD'),
 ('cadtipofuncionario',     'Tipos de Funcionário',          'CAD'),
 ('cadcurso',               'Cursos',                        'CAD'),
 ('cadturma',               'Turmas',                        'CAD'),
 ('cadaluno',               'Alunos',                        'PES'),
 ('cadenderecoaluno',       'Endereços do Aluno',            'PES'),
 ('cadalututurma',          'Matrícula (Aluno/Turma)',       'PES'),
 ('caddigialuno',           'Digitalização de Documentos do Aluno', 'PES'),
 ('cadfuncionario',         'Funcionários',                  'PES'),
 ('cadfuncionarioendereco', 'Endereços do Funcionário',      'PES'),
 ('cadfuncionariomenu',     'Menu de Funcionários',          'PES'),
 ('cadareceber',            'Contas a Receber',              'FIN'),
 ('cadapagar',              'Contas a Pagar',                'FIN'),
 ('baixatitulo',            'Baixa de Títulos',              'FIN'),
 ('digitalizar',            'Digitalização de Documentos',   'FIN'),
 ('planoconta',             'Plano de Contas',               'FIN'),
 ('planoconta_item',        'Itens do Plano de Contas',      'FIN'),
 ('caddespesafixa',         'Despesas Fixas',                'FIN'),
 ('cadrecboleto',           'Recebimento por Boleto',        'FIN'),
 ('cadarquivoretorno',      'Arquivo de Retorno',            'FIN'),
 ('relbalanceteanual',      'Balancete Anual',               'REL'),
 ('relcursoturma',          'Relatório de Cursos e Turmas',  'REL'),
 ('relextrato',             'Extrato Mensal',                'REL'),
 ('relprevisao',            'Previsão',                      'REL'),
 ('relsimulacao',           'Extrato Simulado',              'REL');

INSERT INTO sgacesso (PerCodigo, FunCodigo, Inclusao, Alteracao, Consulta, Exclusao, Tela)
  SELECT '1', FunCodigo, 'T', 'T', 'T', 'T', 'T' FROM sgfuncao;

INSERT INTO tipocadastro (TcadCodigo, TcadDescricao) VALUES
 (1, 'Aluno'), (2, 'Funcionário'), (3, 'Fornecedor'), (4, 'Responsável');

INSERT INTO formapagamento (FpgCodigo, FpgDescricao) VALUES
 (1, 'Dinheiro'), (2, 'Cheque'), (3, 'Boleto'), (4, 'Cartão');

INSERT INTO tipocontabanco (TcoCodigo, TcoDescricao) VALUES
 (1, 'Corrente'), (2, 'Poupança'), (3, 'Aplicação');

INSERT INTO tipomovimento (TmoCodigo, TmoDescricao) VALUES
 (1, 'A Receber'), (2, 'A Pagar');

INSERT INTO classificacao (ClsCodigo, ClsDescricao) VALUES (1, 'Matrícula');
INSERT INTO descricaotitulo (TicCodigo, TicDescricao, ClsCodigo, FlagSituacao) VALUES (1, 'Taxa de Matrícula', 1, 'A');
