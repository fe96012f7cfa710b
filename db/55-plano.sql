-- Plano de contas and its items (PlanoConta.aspx.vb, planoconta_item.aspx.vb).
DELIMITER //
-- Search grid: cell 0 = PlcCodigo. Description contains @Descricao; months within @MesIni..@MesFim; year = @Ano;
-- @conta / @Tipomov 0 = all.
CREATE OR REPLACE PROCEDURE StpWebPesquisaPLanoConta()
BEGIN
  DECLARE vDesc VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
  SET vDesc = TRIM(COALESCE(@Descricao, ''));
  SELECT p.PlcCodigo, p.PlcDescricao, p.PlcAno, p.MesIni, p.MesFim, COALESCE(t.TmoDescricao, '') AS TmoDescricao
    FROM planoconta p LEFT JOIN tipomovimento t ON t.TmoCodigo = p.TmoCodigo
   WHERE p.PlcDescricao LIKE CONCAT('%', vDesc, '%') AND p.MesIni >= COALESCE(@MesIni, 1)
     AND p.MesFim <= COALESCE(@MesFim, 12) AND p.PlcAno = COALESCE(@Ano, p.PlcAno)
     AND COALESCE(@conta, 0) IN (0, p.CbcCodigo) AND COALESCE(@Tipomov, 0) IN (0, p.TmoCodigo)
   ORDER BY p.PlcDescricao;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraPlanoContas()
BEGIN
  SELECT PlcCodigo, CbcCodigo AS CBCCodigo, PlcDescricao, PlcDiaVencimento, PlcAno, MesIni, MesFim, PlcObservacoes,
         FlagSituacao, TmoCodigo AS tmocodigo
    FROM planoconta WHERE PlcCodigo = @plcCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebGravaPlanoContas()
BEGIN
  IF COALESCE(@FlagIncAtu, 'I') = 'A' THEN
    UPDATE planoconta SET CbcCodigo = COALESCE(@CBCCodigo, 0), TmoCodigo = COALESCE(@tmocodigo, 0),
           PlcDescricao = COALESCE(@PlcDescricao, ''), PlcDiaVencimento = COALESCE(@PlcDiaVencimento, 1),
           PlcAno = COALESCE(@PlcAno, 0), MesIni = COALESCE(@MesIni, 1), MesFim = COALESCE(@MesFim, 12),
           PlcObservacoes = COALESCE(@PlcObservacoes, ''), FlagSituacao = COALESCE(@FlagSituacao, 'A')
     WHERE PlcCodigo = @PlcCodigo;
    SELECT @PlcCodigo AS Codigo;
  ELSE
    INSERT INTO planoconta (CbcCodigo, TmoCodigo, PlcDescricao, PlcDiaVencimento, PlcAno, MesIni, MesFim,
                            PlcObservacoes, FlagSituacao)
    VALUES (COALESCE(@CBCCodigo, 0), COALESCE(@tmocodigo, 0), COALESCE(@PlcDescricao, ''),
            COALESCE(@PlcDiaVencimento, 1), COALESCE(@PlcAno, 0), COALESCE(@MesIni, 1), COALESCE(@MesFim, 12),
            COALESCE(@PlcObservacoes, ''), COALESCE(@FlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  END IF;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiPlanoConta()
BEGIN
  DELETE FROM planoconta WHERE PlcCodigo = @plcCodigo;
END //

-- Items grid: cell 0 = PciCodigo.
CREATE OR REPLACE PROCEDURE StpWebMostraPlanoContaItemDataGrid()
BEGIN
  SELECT i.PciCodigo, COALESCE(t.TicDescricao, '') AS TicDescricao, COALESCE(f.FpgDescricao, '') AS FpgDescricao,
         COALESCE(c.AluNome, '') AS AluNome, i.PciValor, i.FlagSituacao
    FROM planocontaitem i LEFT JOIN descricaotitulo t ON t.TicCodigo = i.TicCodigo
         LEFT JOIN formapagamento f ON f.FpgCodigo = i.FpgCodigo LEFT JOIN cadastro c ON c.AluCodigo = i.FunCodigo
   WHERE i.PlcCodigo = @plcCodigo ORDER BY i.PciCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraPlanoContaItem()
BEGIN
  SELECT i.FpgCodigo, i.FlagSituacao, COALESCE(t.ClsCodigo, 0) AS ClsCodigo, i.TicCodigo, i.FunCodigo AS funcodigo,
         i.PciValor AS PCIvalor
    FROM planocontaitem i LEFT JOIN descricaotitulo t ON t.TicCodigo = i.TicCodigo
   WHERE i.PciCodigo = @pciCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebGravaPlanoContaItem()
BEGIN
  IF COALESCE(@FlagIncAtu, 'I') = 'A' THEN
    UPDATE planocontaitem SET FpgCodigo = COALESCE(@FpgCodigo, 0), FlagSituacao = COALESCE(@FlagSituacao, 'A'),
           PciValor = COALESCE(@PciValor, 0), TicCodigo = COALESCE(@TicCodigo, 0), FunCodigo = COALESCE(@Funcodigo, 0)
     WHERE PciCodigo = @pciCodigo;
    SELECT @pciCodigo AS Codigo;
  ELSE
    INSERT INTO planocontaitem (PlcCodigo, FpgCodigo, TicCodigo, FunCodigo, PciValor, FlagSituacao)
    VALUES (COALESCE(@plccodigo, 0), COALESCE(@FpgCodigo, 0), COALESCE(@TicCodigo, 0), COALESCE(@Funcodigo, 0),
            COALESCE(@PciValor, 0), COALESCE(@FlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  END IF;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiPlanoContaItem()
BEGIN
  DELETE FROM planocontaitem WHERE PciCodigo = @pciCodigo;
END //
DELIMITER ;
