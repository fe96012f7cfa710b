-- Report procedures (CrystalExport runs them with the page's parameters). Read-only.
-- Money columns are signed: receipts (tmo 1) positive, payments (tmo 2) negative. 0 in a code parameter = all.
DELIMITER //

-- RelCursoTurma: active enrolments of a course (@CurCodigo) and class (@TurCodigo).
CREATE OR REPLACE PROCEDURE StpWebRelCursoTurma()
BEGIN
  SELECT c.CurDescricao AS Curso, t.TurDescricao AS Turma, a.AluCodigo AS Codigo, a.AluNome AS Aluno, a.AluCPF AS CPF
    FROM alunoturma at JOIN turma t ON t.TurCodigo = at.TurCodigo JOIN curso c ON c.CurCodigo = t.CurCodigo
    JOIN cadastro a ON a.AluCodigo = at.AluCodigo
   WHERE at.FlagSituacao = 'A' AND COALESCE(@CurCodigo, 0) IN (0, t.CurCodigo) AND COALESCE(@TurCodigo, 0) IN (0, t.TurCodigo)
   ORDER BY c.CurDescricao, t.TurDescricao, a.AluNome;
END //

-- Movements of account @Conta and type @TiPoMovimento (1 receitas, 2 despesas, 3 todos) whose date (paid or due,
-- per @Baixa) falls in @Mes/@Ano; shared by the statement (paid) and the forecast (open).
CREATE OR REPLACE PROCEDURE StpWebRelMovimentosMes(Baixa CHAR(1))
BEGIN
  SELECT DATE_FORMAT(IF(Baixa = 'S', m.MovDtPagamento, m.MovDtVencimento), '%d/%m/%Y') AS Data, cb.CbcDescricao AS Conta,
         tm.TmoDescricao AS Tipo, COALESCE(dt.TicDescricao, '') AS Titulo, COALESCE(p.AluNome, '') AS Pessoa,
         CAST(IF(m.TmoCodigo = 2, -1, 1) * (m.MovValor + m.MovVlrJuros + m.MovVlrEncargos - m.MovVlrDesconto) AS DECIMAL(19,2)) AS Valor
    FROM movimento m JOIN contabanco cb ON cb.CbcCodigo = m.CbcCodigo JOIN tipomovimento tm ON tm.TmoCodigo = m.TmoCodigo
    LEFT JOIN descricaotitulo dt ON dt.TicCodigo = m.TicCodigo LEFT JOIN cadastro p ON p.AluCodigo = m.FunCodigo
   WHERE m.FlagSituacao = 'A' AND m.MovFlagBaixa = Baixa
     AND MONTH(IF(Baixa = 'S', m.MovDtPagamento, m.MovDtVencimento)) = COALESCE(@Mes, 0)
     AND YEAR(IF(Baixa = 'S', m.MovDtPagamento, m.MovDtVencimento)) = COALESCE(@Ano, 0)
     AND COALESCE(@Conta, 0) IN (0, m.CbcCodigo) AND COALESCE(@TiPoMovimento, 3) IN (3, m.TmoCodigo)
   ORDER BY IF(Baixa = 'S', m.MovDtPagamento, m.MovDtVencimento), m.MovCodigo;
END //

-- relextrato: movements paid in the month.
CREATE OR REPLACE PROCEDURE StpWebExtratoMensal()
BEGIN
  CALL StpWebRelMovimentosMes('S');
END //

-- relprevisao: open movements due in the month.
CREATE OR REPLACE PROCEDURE StpWebRelPrevisao()
BEGIN
  CALL StpWebRelMovimentosMes('N');
END //

-- relsimulacao: open movements of account @cbccodigo due up to the end of @mesachegar/@anoachegar, with the balance
-- they would leave, starting from the balance of the movements already paid.
CREATE OR REPLACE PROCEDURE stpwebrelSimulacao()
BEGIN
  DECLARE vConta INT DEFAULT COALESCE(@cbccodigo, 0);
  DECLARE vSaldo DECIMAL(19,4);
  SELECT COALESCE(SUM(IF(TmoCodigo = 2, -1, 1) * (MovValor + MovVlrJuros + MovVlrEncargos - MovVlrDesconto)), 0) INTO vSaldo
    FROM movimento WHERE FlagSituacao = 'A' AND MovFlagBaixa = 'S' AND vConta IN (0, CbcCodigo);
  SELECT DATE_FORMAT(m.MovDtVencimento, '%d/%m/%Y') AS Vencimento, cb.CbcDescricao AS Conta, COALESCE(dt.TicDescricao, '') AS Titulo,
         CAST(IF(m.TmoCodigo = 2, -1, 1) * m.MovValor AS DECIMAL(19,2)) AS Valor,
         CAST(vSaldo + SUM(IF(m.TmoCodigo = 2, -1, 1) * m.MovValor) OVER (ORDER BY m.MovDtVencimento, m.MovCodigo) AS DECIMAL(19,2)) AS Saldo
    FROM movimento m JOIN contabanco cb ON cb.CbcCodigo = m.CbcCodigo LEFT JOIN descricaotitulo dt ON dt.TicCodigo = m.TicCodigo
   WHERE m.FlagSituacao = 'A' AND m.MovFlagBaixa = 'N' AND vConta IN (0, m.CbcCodigo)
     AND m.MovDtVencimento < DATE_ADD(MAKEDATE(COALESCE(@anoachegar, 0), 1), INTERVAL COALESCE(@mesachegar, 1) MONTH)
   ORDER BY m.MovDtVencimento, m.MovCodigo;
END //

-- cadaluno Imprimir: students by name / CPF (parts), code and situation ('' or blank = all), like the page's search.
CREATE OR REPLACE PROCEDURE stpWebRelCliente()
BEGIN
  DECLARE vNome VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@CliNome, ''));
  DECLARE vCpf VARCHAR(20) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@CliCpfCnpj, ''));
  DECLARE vCodigo VARCHAR(20) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@CliCodigo, ''));
  DECLARE vSituacao VARCHAR(1) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@FlagSituacao, ''));
  SELECT AluCodigo AS Codigo, AluNome AS Nome, AluCPF AS CPF, AluRG AS RG, CONCAT(AluDDDFoneRes, ' ', AluFoneRes) AS Telefone,
         AluEmail AS Email, FlagSituacao AS Situacao
    FROM cadastro
   WHERE TcadCodigo = 1 AND AluNome LIKE CONCAT('%', vNome, '%') AND AluCPF LIKE CONCAT('%', vCpf, '%')
     AND (vCodigo = '' OR AluCodigo = vCodigo) AND (vSituacao = '' OR FlagSituacao = vSituacao)
   ORDER BY AluNome;
END //
DELIMITER ;
