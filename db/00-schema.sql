-- DaldaLin database schema (MariaDB 10.11, lower_case_table_names=1, behind the SQL Server stand-in).
-- Loaded first into a fresh database `daldalin`.
--
-- Modules (sgfuncao.ModCodigo; the CadAcesso "módulo" dropdown uses these values):
--   ACE  Controle de Acesso   cadacesso, cadacessomenu, cadacessoperfil, cadacessousuario
--   CAD  Cadastros Gerais     cadbanco, cadagencia, cadcontabanco, cadtipoconta, cadclassificacao, caddescricaotitulo,
--                             cadtipoendereco, cadtipofuncionario, cadcurso, cadturma
--   PES  Pessoas              cadaluno, cadenderecoaluno, cadalututurma, caddigialuno, cadfuncionario,
--                             cadfuncionarioendereco, cadfuncionariomenu
--   FIN  Financeiro           cadareceber, cadapagar, baixatitulo, digitalizar, planoconta, planoconta_item,
--                             caddespesafixa, cadrecboleto, cadarquivoretorno
--   REL  Relatórios           relbalanceteanual, relcursoturma, relextrato, relprevisao, relsimulacao
-- Screen code (sgfuncao.FunCodigo) = the page's .aspx file name in lower case without extension.
--
-- Conventions: every column is NOT NULL with a default (procedures pass COALESCE(@x, default) for optional values);
-- '1900-01-01' = no date; FlagSituacao 'A' active / 'I' inactive; MovFlagBaixa 'S'/'N'; sgacesso flags 'T'/'F';
-- integer FK columns hold 0 for "none" (no enforced foreign keys).

ALTER DATABASE CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
SET NAMES utf8mb4 COLLATE utf8mb4_general_ci;
SET default_storage_engine = InnoDB;

-- ---------- Access control ----------
CREATE TABLE sgperfil (
  PerCodigo    CHAR(10)    NOT NULL PRIMARY KEY,
  PerDescricao VARCHAR(50) NOT NULL DEFAULT '',
  NivCodigo    INT         NOT NULL DEFAULT 1,
  SnvCodigo    INT         NOT NULL DEFAULT 1,
  EstCodigo    INT         NOT NULL DEFAULT 1
);

CREATE TABLE sgusuario (
  UsuLogin  CHAR(20)    NOT NULL PRIMARY KEY,
  UsuNome   VARCHAR(60) NOT NULL DEFAULT '',
  UsuSenha  VARCHAR(30) NOT NULL DEFAULT '',
  PerCodigo CHAR(10)    NOT NULL DEFAULT '',
  KEY (PerCodigo)
);

CREATE TABLE sgfuncao (
  FunCodigo    CHAR(30)    NOT NULL PRIMARY KEY,
  FunDescricao VARCHAR(60) NOT NULL DEFAULT '',
  ModCodigo    CHAR(10)    NOT NULL DEFAULT '',
  KEY (ModCodigo)
);

CREATE TABLE sgacesso (
  PerCodigo CHAR(10) NOT NULL,
  FunCodigo CHAR(30) NOT NULL,
  Inclusao  CHAR(1)  NOT NULL DEFAULT 'F',
  Alteracao CHAR(1)  NOT NULL DEFAULT 'F',
  Consulta  CHAR(1)  NOT NULL DEFAULT 'F',
  Exclusao  CHAR(1)  NOT NULL DEFAULT 'F',
  Tela      CHAR(1)  NOT NULL DEFAULT 'F',
  PRIMARY KEY (PerCodigo, FunCodigo)
);

-- ---------- People ----------
CREATE TABLE tipocadastro (
  TcadCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TcadDescricao VARCHAR(40) NOT NULL DEFAULT ''
);

CREATE TABLE cadastro (
  AluCodigo         INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TcadCodigo        INT NOT NULL DEFAULT 1,
  AluNome           VARCHAR(100) NOT NULL DEFAULT '',
  AluCPF            VARCHAR(20)  NOT NULL DEFAULT '',
  AluRG             VARCHAR(20)  NOT NULL DEFAULT '',
  AluDataNasc       DATE NOT NULL DEFAULT '1900-01-01',
  AluDataCadastro   DATE NOT NULL DEFAULT '1900-01-01',
  AluHomePage       VARCHAR(100) NOT NULL DEFAULT '',
  AluEmail          VARCHAR(100) NOT NULL DEFAULT '',
  AluDDDCel         VARCHAR(4)   NOT NULL DEFAULT '',
  AluCelular        VARCHAR(15)  NOT NULL DEFAULT '',
  AluDDDFoneRes     VARCHAR(4)   NOT NULL DEFAULT '',
  AluFoneRes        VARCHAR(15)  NOT NULL DEFAULT '',
  AluDDDFoneCom     VARCHAR(4)   NOT NULL DEFAULT '',
  AluFoneCom        VARCHAR(15)  NOT NULL DEFAULT '',
  AluDDDFAX         VARCHAR(4)   NOT NULL DEFAULT '',
  AluFAX            VARCHAR(15)  NOT NULL DEFAULT '',
  AluNomeContato    VARCHAR(100) NOT NULL DEFAULT '',
  AluDDDFoneContato VARCHAR(4)   NOT NULL DEFAULT '',
  AluFoneContato    VARCHAR(15)  NOT NULL DEFAULT '',
  FlagSituacao      CHAR(1) NOT NULL DEFAULT 'A',
  KEY (TcadCodigo), KEY (AluNome)
);

CREATE TABLE tipofuncionario (
  TfuCodigo       INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TfuDescricao    VARCHAR(60) NOT NULL DEFAULT '',
  TfuFlagSituacao CHAR(1) NOT NULL DEFAULT 'A'
);

CREATE TABLE funcionario (
  FunCodigo           INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AluCodigo           INT NOT NULL DEFAULT 0,
  TfuCodigo           INT NOT NULL DEFAULT 0,
  FunDadosAdicionais  VARCHAR(255) NOT NULL DEFAULT '',
  FunFuncao           VARCHAR(60)  NOT NULL DEFAULT '',
  FunCartTrabalho     VARCHAR(30)  NOT NULL DEFAULT '',
  FunTitEleitor       VARCHAR(30)  NOT NULL DEFAULT '',
  FunZona             VARCHAR(10)  NOT NULL DEFAULT '',
  FunCNH              VARCHAR(30)  NOT NULL DEFAULT '',
  FunDataAdmissao     DATE NOT NULL DEFAULT '1900-01-01',
  FunDataDesligamento DATE NOT NULL DEFAULT '1900-01-01',
  KEY (AluCodigo), KEY (TfuCodigo)
);

CREATE TABLE tipoendereco (
  TenCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TenDescricao VARCHAR(60) NOT NULL DEFAULT ''
);

CREATE TABLE endereco (
  EndCodigo      INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AluCodigo      INT NOT NULL DEFAULT 0,
  TenCodigo      INT NOT NULL DEFAULT 0,
  EndCep         VARCHAR(10)  NOT NULL DEFAULT '',
  EndPais        VARCHAR(60)  NOT NULL DEFAULT '',
  EndUf          CHAR(2)      NOT NULL DEFAULT '',
  EndCidade      VARCHAR(60)  NOT NULL DEFAULT '',
  EndBairro      VARCHAR(60)  NOT NULL DEFAULT '',
  EndRua         VARCHAR(100) NOT NULL DEFAULT '',
  EndComplemento VARCHAR(60)  NOT NULL DEFAULT '',
  EndReferencia  VARCHAR(100) NOT NULL DEFAULT '',
  EndObs         VARCHAR(255) NOT NULL DEFAULT '',
  FlagSituacao   CHAR(1) NOT NULL DEFAULT 'A',
  KEY (AluCodigo)
);

-- ---------- Courses and enrolment ----------
CREATE TABLE curso (
  CurCodigo       INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CurDescricao    VARCHAR(100) NOT NULL DEFAULT '',
  CurCargaHR      INT NOT NULL DEFAULT 0,
  CurDataCadastro DATE NOT NULL DEFAULT '1900-01-01',
  FlagSituacao    CHAR(1) NOT NULL DEFAULT 'A'
);

CREATE TABLE turma (
  TurCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CurCodigo    INT NOT NULL DEFAULT 0,
  TurDescricao VARCHAR(100) NOT NULL DEFAULT '',
  TurPeriodo   INT NOT NULL DEFAULT 0,
  FlagSituacao CHAR(1) NOT NULL DEFAULT 'A',
  KEY (CurCodigo)
);

CREATE TABLE alunoturma (
  AltCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AluCodigo    INT NOT NULL DEFAULT 0,
  TurCodigo    INT NOT NULL DEFAULT 0,
  FunCodigo    INT NOT NULL DEFAULT 0,   -- cadastro.AluCodigo of the salesperson (responsável comercial)
  RecCodigo    INT NOT NULL DEFAULT 0,   -- areceber row of the enrolment fee
  MovCodigo    INT NOT NULL DEFAULT 0,   -- its movimento row
  FlagSituacao CHAR(1) NOT NULL DEFAULT 'A',
  KEY (AluCodigo), KEY (TurCodigo)
);

-- ---------- Banking ----------
CREATE TABLE banco (
  BcnCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BcnDescricao VARCHAR(60) NOT NULL DEFAULT ''
);

CREATE TABLE agencia (
  AgeCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AgeDescricao VARCHAR(60) NOT NULL DEFAULT '',
  BcnCodigo    INT NOT NULL DEFAULT 0,
  KEY (BcnCodigo)
);

CREATE TABLE tipocontabanco (
  TcoCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TcoDescricao VARCHAR(40) NOT NULL DEFAULT ''
);

CREATE TABLE contabanco (
  CbcCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CbcDescricao VARCHAR(60) NOT NULL DEFAULT '',
  AgeCodigo    INT NOT NULL DEFAULT 0,
  TcoCodigo    INT NOT NULL DEFAULT 0,
  FlagSituacao CHAR(1) NOT NULL DEFAULT 'A',
  KEY (AgeCodigo)
);

-- ---------- Finance ----------
CREATE TABLE classificacao (
  ClsCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ClsDescricao VARCHAR(60) NOT NULL DEFAULT ''
);

CREATE TABLE descricaotitulo (
  TicCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TicDescricao VARCHAR(60) NOT NULL DEFAULT '',
  ClsCodigo    INT NOT NULL DEFAULT 0,
  FlagSituacao CHAR(1) NOT NULL DEFAULT 'A',
  KEY (ClsCodigo)
);

CREATE TABLE formapagamento (
  FpgCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  FpgDescricao VARCHAR(40) NOT NULL DEFAULT ''
);

CREATE TABLE tipomovimento (
  TmoCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,   -- 1 a receber, 2 a pagar
  TmoDescricao VARCHAR(40) NOT NULL DEFAULT ''
);

CREATE TABLE movimento (
  MovCodigo         INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TmoCodigo         INT NOT NULL DEFAULT 0,
  TicCodigo         INT NOT NULL DEFAULT 0,
  FpgCodigo         INT NOT NULL DEFAULT 0,
  CbcCodigo         INT NOT NULL DEFAULT 0,
  FunCodigo         INT NOT NULL DEFAULT 0,   -- cadastro.AluCodigo of the person (payer, supplier, salesperson)
  RebCodigo         INT NOT NULL DEFAULT 0,
  PciCodigo         INT NOT NULL DEFAULT 0,   -- planocontaitem that generated it, 0 = none
  MovValor          DECIMAL(19,4) NOT NULL DEFAULT 0,
  MovVlrJuros       DECIMAL(19,4) NOT NULL DEFAULT 0,
  MovVlrEncargos    DECIMAL(19,4) NOT NULL DEFAULT 0,
  MovVlrDesconto    DECIMAL(19,4) NOT NULL DEFAULT 0,
  MovDtVencimento   DATE NOT NULL DEFAULT '1900-01-01',
  MovDtCadastro     DATE NOT NULL DEFAULT '1900-01-01',
  MovDtPagamento    DATE NOT NULL DEFAULT '1900-01-01',
  MovDtCancelamento DATE NOT NULL DEFAULT '1900-01-01',
  MovDtConciliacao  DATE NOT NULL DEFAULT '1900-01-01',
  MovFlagBaixa      CHAR(1) NOT NULL DEFAULT 'N',
  FlagSituacao      CHAR(1) NOT NULL DEFAULT 'A',
  MovObservacoes    VARCHAR(500) NOT NULL DEFAULT '',
  KEY (TmoCodigo), KEY (CbcCodigo), KEY (TicCodigo), KEY (MovDtVencimento)
);

CREATE TABLE areceber (
  RecCodigo INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MovCodigo INT NOT NULL DEFAULT 0,
  KEY (MovCodigo)
);

CREATE TABLE apagar (
  PagCodigo     INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MovCodigo     INT NOT NULL DEFAULT 0,
  PagNumNotaF   VARCHAR(20) NOT NULL DEFAULT '',
  PagDiasAtraso VARCHAR(10) NOT NULL DEFAULT '',
  KEY (MovCodigo)
);

CREATE TABLE movimentoimagem (
  ImovCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MovCodigo     INT NOT NULL DEFAULT 0,
  ImovPath      VARCHAR(255) NOT NULL DEFAULT '',   -- '<movcodigo>/<file name>'
  ImovDescricao VARCHAR(100) NOT NULL DEFAULT '',
  KEY (MovCodigo)
);

CREATE TABLE planoconta (
  PlcCodigo        INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CbcCodigo        INT NOT NULL DEFAULT 0,
  TmoCodigo        INT NOT NULL DEFAULT 0,
  PlcDescricao     VARCHAR(100) NOT NULL DEFAULT '',
  PlcDiaVencimento INT NOT NULL DEFAULT 1,
  PlcAno           INT NOT NULL DEFAULT 0,
  MesIni           INT NOT NULL DEFAULT 1,
  MesFim           INT NOT NULL DEFAULT 12,
  PlcObservacoes   VARCHAR(500) NOT NULL DEFAULT '',
  FlagSituacao     CHAR(1) NOT NULL DEFAULT 'A'
);

CREATE TABLE planocontaitem (
  PciCodigo    INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  PlcCodigo    INT NOT NULL DEFAULT 0,
  FpgCodigo    INT NOT NULL DEFAULT 0,
  TicCodigo    INT NOT NULL DEFAULT 0,
  FunCodigo    INT NOT NULL DEFAULT 0,   -- cadastro.AluCodigo
  PciValor     DECIMAL(19,4) NOT NULL DEFAULT 0,
  FlagSituacao CHAR(1) NOT NULL DEFAULT 'A',
  KEY (PlcCodigo)
);
