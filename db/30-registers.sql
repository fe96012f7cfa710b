-- Registers: banks, agencies, bank accounts, classifications, title descriptions, address and employee
-- types, courses, classes. Grids: key in column 0. Saves return one row with Codigo.
DELIMITER //
CREATE OR REPLACE PROCEDURE StpWebMostraBancoDataGrid() BEGIN
  SELECT BcnCodigo, BcnDescricao FROM banco ORDER BY BcnCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraBanco() BEGIN
  SELECT BcnCodigo, BcnDescricao FROM banco WHERE BcnCodigo = @BcnCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaBanco() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO banco (BcnDescricao) VALUES (COALESCE(@BcnDescricao, ''));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE banco SET BcnDescricao = COALESCE(@BcnDescricao, '') WHERE BcnCodigo = @BcnCodigo;
    SELECT @BcnCodigo AS Codigo;
  END IF;
END //
-- Also called by CadAgencia (@AgeCodigo: deletes the agency) and cadContaBanco (@cbcCodigo: the page says
-- "Marcado como Inativo", so the account is marked inactive).
CREATE OR REPLACE PROCEDURE stpWebExcluiBanco() BEGIN
  IF @AgeCodigo IS NOT NULL THEN
    DELETE FROM agencia WHERE AgeCodigo = @AgeCodigo;
  ELSEIF @cbcCodigo IS NOT NULL THEN
    UPDATE contabanco SET FlagSituacao = 'I' WHERE CbcCodigo = @cbcCodigo;
  ELSE
    DELETE FROM banco WHERE BcnCodigo = @BcnCodigo;
  END IF;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraAgenciaDataGrid() BEGIN
  SELECT a.AgeCodigo, a.AgeDescricao, b.BcnDescricao
    FROM agencia a LEFT JOIN banco b ON b.BcnCodigo = a.BcnCodigo ORDER BY a.AgeCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraAgencia() BEGIN
  SELECT AgeCodigo, AgeDescricao, BcnCodigo FROM agencia WHERE AgeCodigo = @AgeCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaAgencia() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO agencia (AgeDescricao, BcnCodigo) VALUES (COALESCE(@AgeDescricao, ''), COALESCE(@BcnCodigo, 0));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE agencia SET AgeDescricao = COALESCE(@AgeDescricao, ''), BcnCodigo = COALESCE(@BcnCodigo, 0)
     WHERE AgeCodigo = @AgeCodigo;
    SELECT @AgeCodigo AS Codigo;
  END IF;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraContaBancodatagrid() BEGIN
  SELECT c.CbcCodigo, c.CbcDescricao, CONCAT(b.BcnDescricao, ' ', a.AgeDescricao) AS Agencia, t.TcoDescricao, c.FlagSituacao
    FROM contabanco c LEFT JOIN agencia a ON a.AgeCodigo = c.AgeCodigo LEFT JOIN banco b ON b.BcnCodigo = a.BcnCodigo
    LEFT JOIN tipocontabanco t ON t.TcoCodigo = c.TcoCodigo ORDER BY c.CbcCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraContaBanco() BEGIN
  SELECT CbcCodigo, CbcDescricao, AgeCodigo, TcoCodigo, FlagSituacao FROM contabanco WHERE CbcCodigo = @cbcCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaContaBanco() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO contabanco (CbcDescricao, AgeCodigo, TcoCodigo)
      VALUES (COALESCE(@cbcDescricao, ''), COALESCE(@ageCodigo, 0), COALESCE(@tcoCodigo, 0));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE contabanco SET CbcDescricao = COALESCE(@cbcDescricao, ''), AgeCodigo = COALESCE(@ageCodigo, 0),
           TcoCodigo = COALESCE(@tcoCodigo, 0) WHERE CbcCodigo = @CbcCodigo;
    SELECT @CbcCodigo AS Codigo;
  END IF;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraClassificacaoDataGrid() BEGIN
  SELECT ClsCodigo, ClsDescricao FROM classificacao ORDER BY ClsCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraClassificacao() BEGIN
  SELECT ClsCodigo, ClsDescricao FROM classificacao WHERE ClsCodigo = @ClsCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaClassificacao() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO classificacao (ClsDescricao) VALUES (COALESCE(@ClsDescricao, ''));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE classificacao SET ClsDescricao = COALESCE(@ClsDescricao, '') WHERE ClsCodigo = @ClsCodigo;
    SELECT @ClsCodigo AS Codigo;
  END IF;
END //
CREATE OR REPLACE PROCEDURE stpWebExcluiClassificacao() BEGIN
  DELETE FROM classificacao WHERE ClsCodigo = @ClsCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraDescricaoTituloDataGrid() BEGIN
  SELECT d.TicCodigo, d.TicDescricao, c.ClsDescricao, d.FlagSituacao
    FROM descricaotitulo d LEFT JOIN classificacao c ON c.ClsCodigo = d.ClsCodigo ORDER BY d.TicCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraDescricaoTitulo() BEGIN
  SELECT TicCodigo, TicDescricao, ClsCodigo, FlagSituacao FROM descricaotitulo WHERE TicCodigo = @tICCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaDescricaoTitulo() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO descricaotitulo (TicDescricao, ClsCodigo, FlagSituacao)
      VALUES (COALESCE(@TicDescricao, ''), COALESCE(@ClsCodigo, 0), COALESCE(@FlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE descricaotitulo SET TicDescricao = COALESCE(@TicDescricao, ''), ClsCodigo = COALESCE(@ClsCodigo, 0),
           FlagSituacao = COALESCE(@FlagSituacao, 'A') WHERE TicCodigo = @TicCodigo;
    SELECT @TicCodigo AS Codigo;
  END IF;
END //
CREATE OR REPLACE PROCEDURE stpWebExcluiDescricaoTitulo() BEGIN
  DELETE FROM descricaotitulo WHERE TicCodigo = @tICCodigo;
END //

-- CadTipoEndereco calls this with no parameter for its grid and with @TenCodigo for one record.
CREATE OR REPLACE PROCEDURE StpWebMostraTipoEnderecoDataGrid() BEGIN
  SELECT TenCodigo, TenDescricao FROM tipoendereco
   WHERE COALESCE(@TenCodigo, 0) = 0 OR TenCodigo = @TenCodigo ORDER BY TenCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaTipoEndereco() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO tipoendereco (TenDescricao) VALUES (COALESCE(@TenDescricao, ''));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE tipoendereco SET TenDescricao = COALESCE(@TenDescricao, '') WHERE TenCodigo = @TenCodigo;
    SELECT @TenCodigo AS Codigo;
  END IF;
END //
CREATE OR REPLACE PROCEDURE stpWebExcluiTipoEndereco() BEGIN
  DELETE FROM tipoendereco WHERE TenCodigo = @TenCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraTipoFuncionarioDataGrid() BEGIN
  SELECT TfuCodigo, TfuDescricao, TfuFlagSituacao FROM tipofuncionario ORDER BY TfuCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraTipoFuncionario() BEGIN
  SELECT TfuCodigo, TfuDescricao, TfuFlagSituacao FROM tipofuncionario WHERE TfuCodigo = @TfuCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaTipoFuncionario() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO tipofuncionario (TfuDescricao, TfuFlagSituacao)
      VALUES (COALESCE(@TfuDescricao, ''), COALESCE(@TfuFlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE tipofuncionario SET TfuDescricao = COALESCE(@TfuDescricao, ''), TfuFlagSituacao = COALESCE(@TfuFlagSituacao, 'A')
     WHERE TfuCodigo = @TfuCodigo;
    SELECT @TfuCodigo AS Codigo;
  END IF;
END //
CREATE OR REPLACE PROCEDURE stpWebExcluiTipoFuncionario() BEGIN
  DELETE FROM tipofuncionario WHERE TfuCodigo = @TfuCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraCursoDataGrid() BEGIN
  SELECT CurCodigo, CurDescricao, CurCargaHR, DATE_FORMAT(CurDataCadastro, '%d/%m/%Y') AS CurDataCadastro, FlagSituacao
    FROM curso ORDER BY CurCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraCurso() BEGIN
  SELECT CurCodigo, CurDescricao, CurCargaHR, DATE_FORMAT(CurDataCadastro, '%d/%m/%Y') AS CurDataCadastro, FlagSituacao
    FROM curso WHERE CurCodigo = @CurCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaCurso() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO curso (CurDescricao, CurCargaHR, CurDataCadastro, FlagSituacao)
      VALUES (COALESCE(@CurDescricao, ''), COALESCE(@CurCargaHR, 0), DATE(COALESCE(@CurDataCadastro, '1900-01-01')),
              COALESCE(@FlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE curso SET CurDescricao = COALESCE(@CurDescricao, ''), CurCargaHR = COALESCE(@CurCargaHR, 0),
           CurDataCadastro = DATE(COALESCE(@CurDataCadastro, '1900-01-01')), FlagSituacao = COALESCE(@FlagSituacao, 'A')
     WHERE CurCodigo = @CurCodigo;
    SELECT @CurCodigo AS Codigo;
  END IF;
END //
CREATE OR REPLACE PROCEDURE stpWebExcluiCurso() BEGIN
  DELETE FROM curso WHERE CurCodigo = @CurCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraTurmaDataGrid() BEGIN
  SELECT t.TurCodigo, t.TurDescricao, c.CurDescricao, t.FlagSituacao
    FROM turma t LEFT JOIN curso c ON c.CurCodigo = t.CurCodigo ORDER BY t.TurCodigo;
END //
CREATE OR REPLACE PROCEDURE StpWebMostraTurma() BEGIN
  SELECT TurCodigo, CurCodigo, TurDescricao, FlagSituacao, TurPeriodo FROM turma WHERE TurCodigo = @TurCodigo;
END //
CREATE OR REPLACE PROCEDURE stpWebGravaTurma() BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO turma (CurCodigo, TurDescricao, FlagSituacao, TurPeriodo)
      VALUES (COALESCE(@CurCodigo, 0), COALESCE(@TurDescricao, ''), COALESCE(@FlagSituacao, 'A'), COALESCE(@TurPeriodo, 0));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE turma SET CurCodigo = COALESCE(@CurCodigo, 0), TurDescricao = COALESCE(@TurDescricao, ''),
           FlagSituacao = COALESCE(@FlagSituacao, 'A'), TurPeriodo = COALESCE(@TurPeriodo, 0) WHERE TurCodigo = @TurCodigo;
    SELECT @TurCodigo AS Codigo;
  END IF;
END //
CREATE OR REPLACE PROCEDURE stpWebExcluiTurma() BEGIN
  DELETE FROM turma WHERE TurCodigo = @TurCodigo;
END //
DELIMITER ;
