-- Finance movements: receivables (CadAReceber), payables (cadapagar), write-off (baixatitulo) and the scanned
-- documents of a movement (Digitalizar). A receivable is a movimento (TmoCodigo 1) with its areceber row, a payable
-- one (TmoCodigo 2) with its apagar row.
DELIMITER //

-- Saves the movement from the page's @variables: 'A' updates movement pMov, otherwise inserts and sets pMov.
CREATE OR REPLACE PROCEDURE finGravaMovimento(INOUT pMov INT)
BEGIN
  IF @FlagIncAtu = 'A' THEN
    UPDATE movimento SET TicCodigo = COALESCE(@TicCodigo, 0), FpgCodigo = COALESCE(@FpgCodigo, 0),
      CbcCodigo = COALESCE(@cbccodigo, 0), FunCodigo = COALESCE(@Funcodigo, 0), MovValor = COALESCE(@MovValor, 0),
      MovVlrJuros = COALESCE(@MovVlrJuros, 0), MovVlrEncargos = COALESCE(@MovVlrEncargos, 0),
      MovVlrDesconto = COALESCE(@MovVlrDesconto, 0), MovDtVencimento = DATE(COALESCE(@MovDtVencimento, '1900-01-01')),
      MovDtCadastro = DATE(COALESCE(@MovDtCadastro, '1900-01-01')), MovDtPagamento = DATE(COALESCE(@movDtPagamento, '1900-01-01')),
      MovDtCancelamento = DATE(COALESCE(@movDtCancelamento, '1900-01-01')),
      MovDtConciliacao = DATE(COALESCE(@MovDtConciliacao, '1900-01-01')), MovFlagBaixa = COALESCE(@movFlagBaixa, 'N'),
      FlagSituacao = COALESCE(@FlagSituacao, 'A'), MovObservacoes = COALESCE(@MovObservacoes, '')
     WHERE MovCodigo = pMov;
  ELSE
    INSERT INTO movimento (TmoCodigo, TicCodigo, FpgCodigo, CbcCodigo, FunCodigo, RebCodigo, PciCodigo, MovValor, MovVlrJuros,
      MovVlrEncargos, MovVlrDesconto, MovDtVencimento, MovDtCadastro, MovDtPagamento, MovDtCancelamento, MovDtConciliacao,
      MovFlagBaixa, FlagSituacao, MovObservacoes)
    VALUES (COALESCE(@tmocodigo, 0), COALESCE(@TicCodigo, 0), COALESCE(@FpgCodigo, 0), COALESCE(@cbccodigo, 0),
      COALESCE(@Funcodigo, 0), COALESCE(@rebcodigo, 0), COALESCE(@pcicodigo, 0), COALESCE(@MovValor, 0),
      COALESCE(@MovVlrJuros, 0), COALESCE(@MovVlrEncargos, 0), COALESCE(@MovVlrDesconto, 0),
      DATE(COALESCE(@MovDtVencimento, '1900-01-01')), DATE(COALESCE(@MovDtCadastro, '1900-01-01')),
      DATE(COALESCE(@movDtPagamento, '1900-01-01')), DATE(COALESCE(@movDtCancelamento, '1900-01-01')),
      DATE(COALESCE(@MovDtConciliacao, '1900-01-01')), COALESCE(@movFlagBaixa, 'N'), COALESCE(@FlagSituacao, 'A'),
      COALESCE(@MovObservacoes, ''));
    SET pMov = LAST_INSERT_ID();
  END IF;
END //

-- Codigo = RecCodigo, MovCodigo = the movement (the page keeps it for Alterar, Excluir and Digitalizar).
CREATE OR REPLACE PROCEDURE StpWebGravaMovimentoAReceber()
BEGIN
  DECLARE vMov INT DEFAULT COALESCE(@MOvCodigo, 0);
  CALL finGravaMovimento(vMov);
  IF @FlagIncAtu = 'A' THEN
    SELECT COALESCE(MAX(RecCodigo), 0) AS Codigo, vMov AS MovCodigo FROM areceber WHERE MovCodigo = vMov;
  ELSE
    INSERT INTO areceber (MovCodigo) VALUES (vMov);
    SELECT LAST_INSERT_ID() AS Codigo, vMov AS MovCodigo;
  END IF;
END //

-- Codigo = PagCodigo, MovCodigo = the movement.
CREATE OR REPLACE PROCEDURE StpWebGravaMovimentoAPagar()
BEGIN
  DECLARE vMov INT DEFAULT COALESCE(@MOvCodigo, 0);
  CALL finGravaMovimento(vMov);
  IF @FlagIncAtu = 'A' THEN
    UPDATE apagar SET PagNumNotaF = COALESCE(@pagnumnotaf, ''), PagDiasAtraso = COALESCE(@pagdiasatraso, '') WHERE MovCodigo = vMov;
    SELECT COALESCE(MAX(PagCodigo), 0) AS Codigo, vMov AS MovCodigo FROM apagar WHERE MovCodigo = vMov;
  ELSE
    INSERT INTO apagar (MovCodigo, PagNumNotaF, PagDiasAtraso) VALUES (vMov, COALESCE(@pagnumnotaf, ''), COALESCE(@pagdiasatraso, ''));
    SELECT LAST_INSERT_ID() AS Codigo, vMov AS MovCodigo;
  END IF;
END //

-- One movement of type pTmo, dates as dd/mm/yyyy text.
CREATE OR REPLACE PROCEDURE finMostraMovimento(pTmo INT)
BEGIN
  SELECT m.FpgCodigo, m.MovFlagBaixa AS movFlagBaixa, m.FlagSituacao, DATE_FORMAT(m.MovDtVencimento, '%d/%m/%Y') AS movDtVencimento,
         DATE_FORMAT(m.MovDtPagamento, '%d/%m/%Y') AS movdtpagamento, DATE_FORMAT(m.MovDtCadastro, '%d/%m/%Y') AS MovDtCadastro,
         DATE_FORMAT(m.MovDtCancelamento, '%d/%m/%Y') AS movDtCancelamento, m.MovVlrDesconto AS movVlrDesconto,
         m.MovVlrJuros AS movVlrJuros, m.MovValor AS movvalor, m.MovObservacoes AS movpagobservacoes,
         COALESCE(t.ClsCodigo, 0) AS ClsCodigo, m.TicCodigo, m.MovCodigo AS movcodigo, m.CbcCodigo AS cbccodigo,
         m.FunCodigo AS funcodigo, COALESCE(p.PagNumNotaF, '') AS pagnumnotaf, m.MovVlrEncargos,
         DATE_FORMAT(m.MovDtConciliacao, '%d/%m/%Y') AS movdtconciliacao
    FROM movimento m LEFT JOIN descricaotitulo t ON t.TicCodigo = m.TicCodigo LEFT JOIN apagar p ON p.MovCodigo = m.MovCodigo
   WHERE m.MovCodigo = @movCodigo AND m.TmoCodigo = pTmo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraMovimentoAReceber()
BEGIN
  CALL finMostraMovimento(1);
END //

CREATE OR REPLACE PROCEDURE StpWebMostraMovimentoAPagar()
BEGIN
  CALL finMostraMovimento(2);
END //

-- Deletes a receivable or a payable (both pages call it) with its rows.
CREATE OR REPLACE PROCEDURE stpWebExcluiContaaPagar()
BEGIN
  DELETE FROM areceber WHERE MovCodigo = @movCodigo;
  DELETE FROM apagar WHERE MovCodigo = @movCodigo;
  DELETE FROM movimentoimagem WHERE MovCodigo = @movCodigo;
  DELETE FROM movimento WHERE MovCodigo = @movCodigo;
END //

-- Search of the three pages (pTmo 0 = both types): char dd/mm/yyyy date ranges, 0 = every code, @tipovalor '=', '>'
-- or '<' compares the value with @PEsValor, @pespagefetuado 'S'/'N' (else all). Cell 0 of each grid = MovCodigo.
CREATE OR REPLACE PROCEDURE finPesquisaMovimento(pTmo INT)
BEGIN
  DECLARE vPago VARCHAR(1) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@pespagefetuado, '0'));
  SELECT m.MovCodigo, tm.TmoDescricao AS Tipo, DATE_FORMAT(m.MovDtVencimento, '%d/%m/%Y') AS Vencimento,
         COALESCE(t.TicDescricao, '') AS Descricao, COALESCE(c.AluNome, '') AS Nome, m.MovValor AS Valor,
         DATE_FORMAT(m.MovDtPagamento, '%d/%m/%Y') AS Pagamento, DATE_FORMAT(m.MovDtConciliacao, '%d/%m/%Y') AS Conciliacao,
         m.MovFlagBaixa AS Baixa
    FROM movimento m LEFT JOIN descricaotitulo t ON t.TicCodigo = m.TicCodigo LEFT JOIN cadastro c ON c.AluCodigo = m.FunCodigo
         LEFT JOIN tipomovimento tm ON tm.TmoCodigo = m.TmoCodigo
   WHERE (pTmo = 0 OR m.TmoCodigo = pTmo)
     AND m.MovDtVencimento BETWEEN STR_TO_DATE(COALESCE(@DTVENCINICIAL, '01/01/1900'), '%d/%m/%Y') AND STR_TO_DATE(COALESCE(@DTVENCFINAL, '01/01/2055'), '%d/%m/%Y')
     AND m.MovDtPagamento BETWEEN STR_TO_DATE(COALESCE(@DTPAGINICIAL, '01/01/1900'), '%d/%m/%Y') AND STR_TO_DATE(COALESCE(@DTPAGFINAL, '01/01/2055'), '%d/%m/%Y')
     AND m.MovDtCancelamento BETWEEN STR_TO_DATE(COALESCE(@DTCANCINICIAL, '01/01/1900'), '%d/%m/%Y') AND STR_TO_DATE(COALESCE(@DTCANCFINAL, '01/01/2055'), '%d/%m/%Y')
     AND m.MovDtConciliacao BETWEEN STR_TO_DATE(COALESCE(@DTCONCINICIAL, '01/01/1900'), '%d/%m/%Y') AND STR_TO_DATE(COALESCE(@DTCONCFINAL, '01/01/2055'), '%d/%m/%Y')
     AND (COALESCE(@PesClassificacao, 0) = 0 OR t.ClsCodigo = @PesClassificacao)
     AND (COALESCE(@PesDescricao, 0) = 0 OR m.TicCodigo = @PesDescricao)
     AND (COALESCE(@TipoCOnta, 0) = 0 OR m.CbcCodigo = @TipoCOnta)
     AND (COALESCE(@FpgPesquisa, 0) = 0 OR m.FpgCodigo = @FpgPesquisa)
     AND CASE TRIM(COALESCE(@tipovalor, '0')) WHEN '=' THEN m.MovValor = @PEsValor WHEN '>' THEN m.MovValor > @PEsValor
                                              WHEN '<' THEN m.MovValor < @PEsValor ELSE TRUE END
     AND (vPago NOT IN ('S', 'N') OR m.MovFlagBaixa = vPago)
   ORDER BY m.MovDtVencimento, m.MovCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebPesquisaContasAReceber()
BEGIN
  CALL finPesquisaMovimento(1);
END //

CREATE OR REPLACE PROCEDURE StpWebPesquisaContasAPagar()
BEGIN
  CALL finPesquisaMovimento(2);
END //

CREATE OR REPLACE PROCEDURE StpWebPesquisaBaixaPagamento()
BEGIN
  CALL finPesquisaMovimento(COALESCE(@TIPOMOVIMENTO, 0));
END //

-- Write-off of one title: char dd/mm/yyyy payment and conciliation dates and the S/N flag.
CREATE OR REPLACE PROCEDURE stpWebGravaBaixaTitulo()
BEGIN
  UPDATE movimento SET MovDtPagamento = STR_TO_DATE(@MovDataPagamento, '%d/%m/%Y'),
         MovDtConciliacao = STR_TO_DATE(@MovDataConciliacao, '%d/%m/%Y'), MovFlagBaixa = COALESCE(@MovFlagBaixa, 'N')
   WHERE MovCodigo = @movCodigo;
  SELECT @movCodigo AS Codigo;
END //

-- Scanned documents of a movement: cells 1 path '<movcodigo>/<file>', 2 code, 3 description, 4 extension.
CREATE OR REPLACE PROCEDURE StpWebMostraMovImagemDataGrid()
BEGIN
  SELECT MovCodigo, ImovPath, ImovCodigo, ImovDescricao, UPPER(SUBSTRING_INDEX(ImovPath, '.', -1)) AS Extensao
    FROM movimentoimagem WHERE MovCodigo = @movcodigo ORDER BY ImovCodigo;
END //

-- I inserts, A changes the description only (the page sends the path with its folder twice on A).
CREATE OR REPLACE PROCEDURE stpWebGravaMovimentoImagem()
BEGIN
  IF @FlagIncAtu = 'A' THEN
    UPDATE movimentoimagem SET ImovDescricao = TRIM(COALESCE(@ImovDescricao, '')) WHERE ImovCodigo = @IMovCodigo;
    SELECT @IMovCodigo AS Codigo;
  ELSEIF @FlagIncAtu = 'I' THEN
    INSERT INTO movimentoimagem (MovCodigo, ImovPath, ImovDescricao)
    VALUES (COALESCE(@movCodigo, 0), TRIM(COALESCE(@ImovPath, '')), TRIM(COALESCE(@ImovDescricao, '')));
    SELECT LAST_INSERT_ID() AS Codigo;
  END IF;
END //

-- Deletes the row only: @Parametro, a shell command the original database server ran, is not run here.
CREATE OR REPLACE PROCEDURE STPWEBEXCLUIMovimentoIMAGEM()
BEGIN
  DELETE FROM movimentoimagem WHERE ImovCodigo = @ImovCodigo;
END //

DELIMITER ;
