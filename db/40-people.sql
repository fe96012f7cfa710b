-- People: students and other persons (cadastro), employees, addresses, enrolment in classes with its charge.
-- Callers: cadaluno, CadFuncionario, cadEnderecoAluno, cadFuncionarioEndereco, cadalututurma, cadRecBoleto.
-- The enrolment charge is a receivable movimento (TmoCodigo 1, TicCodigo 1) with its areceber row; alunoturma keeps
-- both keys and every save of the enrolment keeps that movement in step.
DELIMITER //

-- cadaluno / CadFuncionario: insert or update one person; Codigo = AluCodigo on both.
CREATE OR REPLACE PROCEDURE stpWebGravaCadastro()
BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO cadastro (TcadCodigo, AluNome, AluCPF, AluRG, AluDataNasc, AluDataCadastro, AluHomePage, AluEmail,
      AluDDDCel, AluCelular, AluDDDFoneRes, AluFoneRes, AluDDDFoneCom, AluFoneCom, AluDDDFAX, AluFAX, AluNomeContato,
      AluDDDFoneContato, AluFoneContato, FlagSituacao)
    VALUES (COALESCE(@tcadCodigo, 1), COALESCE(@AluNome, ''), COALESCE(@AluCPF, ''), COALESCE(@AluRG, ''),
      COALESCE(DATE(@AluDataNasc), '1900-01-01'), COALESCE(DATE(@AluDataCadastro), '1900-01-01'),
      COALESCE(@AluHomePage, ''), COALESCE(@AluEmail, ''), COALESCE(@AluDDDCel, ''), COALESCE(@AluCelular, ''),
      COALESCE(@AluDDDFoneRes, ''), COALESCE(@AluFoneRes, ''), COALESCE(@AluDDDFoneCom, ''), COALESCE(@AluFoneCom, ''),
      COALESCE(@AluDDDFAX, ''), COALESCE(@AluFAX, ''), COALESCE(@AluNomeContato, ''), COALESCE(@AluDDDFoneContato, ''),
      COALESCE(@AluFoneContato, ''), COALESCE(@AluFlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE cadastro SET TcadCodigo = COALESCE(@tcadCodigo, TcadCodigo), AluNome = COALESCE(@AluNome, ''),
      AluCPF = COALESCE(@AluCPF, ''), AluRG = COALESCE(@AluRG, ''),
      AluDataNasc = COALESCE(DATE(@AluDataNasc), '1900-01-01'), AluDataCadastro = COALESCE(DATE(@AluDataCadastro), AluDataCadastro),
      AluHomePage = COALESCE(@AluHomePage, ''), AluEmail = COALESCE(@AluEmail, ''), AluDDDCel = COALESCE(@AluDDDCel, ''),
      AluCelular = COALESCE(@AluCelular, ''), AluDDDFoneRes = COALESCE(@AluDDDFoneRes, ''), AluFoneRes = COALESCE(@AluFoneRes, ''),
      AluDDDFoneCom = COALESCE(@AluDDDFoneCom, ''), AluFoneCom = COALESCE(@AluFoneCom, ''), AluDDDFAX = COALESCE(@AluDDDFAX, ''),
      AluFAX = COALESCE(@AluFAX, ''), AluNomeContato = COALESCE(@AluNomeContato, ''),
      AluDDDFoneContato = COALESCE(@AluDDDFoneContato, ''), AluFoneContato = COALESCE(@AluFoneContato, ''),
      FlagSituacao = COALESCE(@AluFlagSituacao, 'A')
     WHERE AluCodigo = @AluCodigo;
    SELECT @AluCodigo AS Codigo;
  END IF;
END //

CREATE OR REPLACE PROCEDURE stpWebMostraCadastro()
BEGIN
  SELECT TcadCodigo AS tcadCodigo, AluCodigo, DATE_FORMAT(AluDataCadastro, '%d/%m/%Y') AS AluDataCadastro, AluNome,
         DATE_FORMAT(AluDataNasc, '%d/%m/%Y') AS AluDataNasc, AluCPF, AluRG, AluHomePage, AluEmail, AluDDDCel, AluCelular,
         AluDDDFoneRes, AluFoneRes, AluFoneCom, AluFAX, AluNomeContato, AluFoneContato, AluDDDFoneCom, AluDDDFAX,
         AluDDDFoneContato, FlagSituacao
    FROM cadastro WHERE AluCodigo = @AluCodigo;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiCadastro()
BEGIN
  DELETE FROM endereco WHERE AluCodigo = @AluCodigo;
  DELETE FROM cadastro WHERE AluCodigo = @AluCodigo;
END //

-- cadaluno search (students only); grid cell 5 = AluCodigo. Blank text and 0 codes mean "no filter".
CREATE OR REPLACE PROCEDURE stpWebPesquisaAluno()
BEGIN
  DECLARE vNome, vCpf, vCodigo VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
  DECLARE vSituacao CHAR(1) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
  SET vNome = TRIM(COALESCE(@aluNome, '')), vCpf = TRIM(COALESCE(@aluCpfCnpj, '')), vCodigo = TRIM(COALESCE(@aluCodigo, '')),
      vSituacao = COALESCE(NULLIF(TRIM(@FlagSituacao), ''), 'A');
  SELECT c.AluNome, c.AluCPF, c.AluRG, DATE_FORMAT(c.AluDataNasc, '%d/%m/%Y') AS AluDataNasc, c.FlagSituacao, c.AluCodigo
    FROM cadastro c
   WHERE c.TcadCodigo = 1 AND c.FlagSituacao = vSituacao
     AND (vNome = '' OR c.AluNome LIKE CONCAT('%', vNome, '%'))
     AND (vCpf = '' OR c.AluCPF LIKE CONCAT('%', vCpf, '%'))
     AND (vCodigo = '' OR c.AluCodigo = vCodigo)
     AND (COALESCE(@curcodigo, 0) = 0 AND COALESCE(@turcodigo, 0) = 0 OR EXISTS (
          SELECT 1 FROM alunoturma a JOIN turma t ON t.TurCodigo = a.TurCodigo
           WHERE a.AluCodigo = c.AluCodigo AND (COALESCE(@curcodigo, 0) = 0 OR t.CurCodigo = @curcodigo)
             AND (COALESCE(@turcodigo, 0) = 0 OR a.TurCodigo = @turcodigo)))
   ORDER BY c.AluNome;
END //

-- CadFuncionario: the employee part (1:1 with cadastro, found by AluCodigo); Codigo = FunCodigo.
CREATE OR REPLACE PROCEDURE stpWebGravaFuncionario()
BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO funcionario (AluCodigo, TfuCodigo, FunDadosAdicionais, FunFuncao, FunCartTrabalho, FunTitEleitor, FunZona,
      FunCNH, FunDataAdmissao, FunDataDesligamento)
    VALUES (@AluCodigo, COALESCE(@TFuCodigo, 0), COALESCE(@FunDadosAdicionais, ''), COALESCE(@FunFuncao, ''),
      COALESCE(@FunCartTrabalho, ''), COALESCE(@FunTitEleitor, ''), COALESCE(@FunZona, ''), COALESCE(@FunCNH, ''),
      COALESCE(DATE(@FunDataAdmissao), '1900-01-01'), COALESCE(DATE(@FunDataDesligamento), '1900-01-01'));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE funcionario SET TfuCodigo = COALESCE(@TFuCodigo, 0), FunDadosAdicionais = COALESCE(@FunDadosAdicionais, ''),
      FunFuncao = COALESCE(@FunFuncao, ''), FunCartTrabalho = COALESCE(@FunCartTrabalho, ''),
      FunTitEleitor = COALESCE(@FunTitEleitor, ''), FunZona = COALESCE(@FunZona, ''), FunCNH = COALESCE(@FunCNH, ''),
      FunDataAdmissao = COALESCE(DATE(@FunDataAdmissao), '1900-01-01'),
      FunDataDesligamento = COALESCE(DATE(@FunDataDesligamento), '1900-01-01')
     WHERE AluCodigo = @AluCodigo;
    SELECT FunCodigo AS Codigo FROM funcionario WHERE AluCodigo = @AluCodigo;
  END IF;
END //

-- Grid: cell 0 = AluCodigo, cell 1 = FunCodigo.
CREATE OR REPLACE PROCEDURE StpWebMostraFuncionarioDataGrid()
BEGIN
  SELECT c.AluCodigo, f.FunCodigo, c.AluNome, COALESCE(t.TfuDescricao, '') AS TfuDescricao, f.FunFuncao
    FROM funcionario f JOIN cadastro c ON c.AluCodigo = f.AluCodigo
    LEFT JOIN tipofuncionario t ON t.TfuCodigo = f.TfuCodigo
   ORDER BY c.AluNome;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraFuncionario()
BEGIN
  SELECT c.AluCodigo, f.FunCodigo, DATE_FORMAT(c.AluDataCadastro, '%d/%m/%Y') AS AluDataCadastro, c.AluNome,
         DATE_FORMAT(c.AluDataNasc, '%d/%m/%Y') AS AluDataNasc, c.AluCPF, c.AluRG, c.AluHomePage, c.AluEmail,
         f.TfuCodigo AS TFuCodigo, c.AluDDDFoneRes, c.AluFoneRes, c.AluDDDCel, c.AluCelular, c.AluDDDFoneCom, c.AluFoneCom,
         c.AluDDDFAX AS AluDDDFax, c.AluFAX AS AluFax, DATE_FORMAT(f.FunDataAdmissao, '%d/%m/%Y') AS FunDataAdmissao,
         DATE_FORMAT(f.FunDataDesligamento, '%d/%m/%Y') AS FunDataDesligamento, f.FunFuncao, f.FunCNH, f.FunCartTrabalho,
         f.FunZona, f.FunTitEleitor, c.FlagSituacao, c.AluNomeContato, c.AluDDDFoneContato, c.AluFoneContato,
         c.TcadCodigo AS tcadcodigo
    FROM funcionario f JOIN cadastro c ON c.AluCodigo = f.AluCodigo
   WHERE f.AluCodigo = @AluCodigo;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiFuncionario()
BEGIN
  DELETE FROM funcionario WHERE AluCodigo = @AluCodigo;
  DELETE FROM endereco WHERE AluCodigo = @AluCodigo;
  DELETE FROM cadastro WHERE AluCodigo = @AluCodigo;
END //

-- Addresses of a person (student or employee, by AluCodigo). A change that sends the placeholder 0 keeps the
-- stored type.
CREATE OR REPLACE PROCEDURE stpWebGravaEnderecoAluno()
BEGIN
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO endereco (AluCodigo, TenCodigo, EndCep, EndPais, EndUf, EndCidade, EndBairro, EndRua, EndComplemento,
      EndReferencia, EndObs, FlagSituacao)
    VALUES (COALESCE(@AluCodigo, 0), COALESCE(@TenCodigo, 0), COALESCE(@EndCep, ''), COALESCE(@EndPAis, ''),
      COALESCE(@EndUf, ''), COALESCE(@EndCidade, ''), COALESCE(@EndBairro, ''), COALESCE(@EndRua, ''),
      COALESCE(@EndComplemento, ''), COALESCE(@EndReferencia, ''), COALESCE(@EndObs, ''), COALESCE(@FlagSituacao, 'A'));
    SELECT LAST_INSERT_ID() AS Codigo;
  ELSE
    UPDATE endereco SET TenCodigo = IF(COALESCE(@TenCodigo, 0) = 0, TenCodigo, @TenCodigo), EndCep = COALESCE(@EndCep, ''),
      EndPais = COALESCE(@EndPAis, ''), EndUf = COALESCE(@EndUf, ''), EndCidade = COALESCE(@EndCidade, ''),
      EndBairro = COALESCE(@EndBairro, ''), EndRua = COALESCE(@EndRua, ''), EndComplemento = COALESCE(@EndComplemento, ''),
      EndReferencia = COALESCE(@EndReferencia, ''), EndObs = COALESCE(@EndObs, ''), FlagSituacao = COALESCE(@FlagSituacao, 'A')
     WHERE EndCodigo = @EndCodigo;
    SELECT @EndCodigo AS Codigo;
  END IF;
END //

-- Grid: cell 0 = EndCodigo.
CREATE OR REPLACE PROCEDURE StpWebMostraEnderecoAlunoDataGrid()
BEGIN
  SELECT e.EndCodigo, COALESCE(t.TenDescricao, '') AS TenDescricao, e.EndRua, e.EndBairro, e.EndCidade, e.EndUf, e.EndCep
    FROM endereco e LEFT JOIN tipoendereco t ON t.TenCodigo = e.TenCodigo
   WHERE e.AluCodigo = @aluCodigo
   ORDER BY e.EndCodigo;
END //

CREATE OR REPLACE PROCEDURE StpWebMostraEnderecoAluno()
BEGIN
  SELECT EndCodigo, AluCodigo, EndCep, EndPais AS EndPAis, EndUf, EndCidade, EndBairro, EndRua, EndComplemento,
         EndReferencia, EndObs, TenCodigo, FlagSituacao
    FROM endereco WHERE EndCodigo = @endCodigo;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiEnderecoAluno()
BEGIN
  DELETE FROM endereco WHERE EndCodigo = @EndCodigo;
END //

-- cadalututurma / cadRecBoleto: grid cell 0 = AltCodigo, cell 1 = AluNome.
CREATE OR REPLACE PROCEDURE StpWebMostraAlunoTurmaDataGrid()
BEGIN
  SELECT a.AltCodigo, c.AluNome, COALESCE(cu.CurDescricao, '') AS CurDescricao, COALESCE(t.TurDescricao, '') AS TurDescricao,
         m.MovValor, DATE_FORMAT(m.MovDtVencimento, '%d/%m/%Y') AS MovDtVencimento, m.MovFlagBaixa
    FROM alunoturma a JOIN cadastro c ON c.AluCodigo = a.AluCodigo
    LEFT JOIN turma t ON t.TurCodigo = a.TurCodigo LEFT JOIN curso cu ON cu.CurCodigo = t.CurCodigo
    LEFT JOIN movimento m ON m.MovCodigo = a.MovCodigo
   WHERE a.AluCodigo = @AluCodigo
   ORDER BY a.AltCodigo;
END //

-- Dates as dd/mm/yyyy text: the pages compare them with '01/01/1900'.
CREATE OR REPLACE PROCEDURE StpWebMostraAlunoTurma()
BEGIN
  SELECT COALESCE(t.CurCodigo, 0) AS CURcodigo, a.TurCodigo, m.MovValor, a.AluCodigo, a.RecCodigo, m.MovFlagBaixa,
         a.MovCodigo AS movcodigo, m.MovVlrDesconto, m.MovObservacoes AS movobservacoes, m.MovVlrJuros, m.MovVlrEncargos,
         a.FlagSituacao, a.FunCodigo, m.FpgCodigo, m.CbcCodigo AS CBCCODIGO,
         DATE_FORMAT(m.MovDtVencimento, '%d/%m/%Y') AS MovDtVencimento, DATE_FORMAT(m.MovDtCadastro, '%d/%m/%Y') AS MovDtCadastro,
         DATE_FORMAT(m.MovDtPagamento, '%d/%m/%Y') AS MovDtPagamento,
         DATE_FORMAT(m.MovDtCancelamento, '%d/%m/%Y') AS MovDtCancelamento,
         DATE_FORMAT(m.MovDtConciliacao, '%d/%m/%Y') AS movdtconciliacao
    FROM alunoturma a JOIN movimento m ON m.MovCodigo = a.MovCodigo
    LEFT JOIN turma t ON t.TurCodigo = a.TurCodigo
   WHERE a.AltCodigo = @AltCodigo;
END //

-- I: the charge (movimento + areceber) and the enrolment; A: the enrolment and its movement. Codigo = AltCodigo.
CREATE OR REPLACE PROCEDURE stpWebGravaAlunoTurma()
BEGIN
  DECLARE vMov, vRec, vAlt INT DEFAULT 0;
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO movimento (TmoCodigo, TicCodigo) VALUES (COALESCE(@tmoCodigo, 1), COALESCE(@ticcodigo, 1));
    SET vMov = LAST_INSERT_ID();
    INSERT INTO areceber (MovCodigo) VALUES (vMov);
    SET vRec = LAST_INSERT_ID();
    INSERT INTO alunoturma (AluCodigo, RecCodigo, MovCodigo) VALUES (COALESCE(@AluCodigo, 0), vRec, vMov);
    SET vAlt = LAST_INSERT_ID();
  ELSE
    SELECT AltCodigo, MovCodigo INTO vAlt, vMov FROM alunoturma WHERE AltCodigo = @AltCodigo;
  END IF;
  UPDATE alunoturma SET TurCodigo = COALESCE(@TurCodigo, 0), FunCodigo = COALESCE(@FunCodigo, 0),
         FlagSituacao = COALESCE(@FlagSituacao, 'A')
   WHERE AltCodigo = vAlt;
  UPDATE movimento SET FpgCodigo = COALESCE(@FpgCodigo, 0), CbcCodigo = COALESCE(@CBCCODIGO, 0),
         FunCodigo = COALESCE(@FunCodigo, 0), RebCodigo = COALESCE(@REBCODIGO, 0), MovValor = COALESCE(@MovValor, 0),
         MovVlrJuros = COALESCE(@MovVlrJuros, 0), MovVlrEncargos = COALESCE(@MovVlrEncargos, 0),
         MovVlrDesconto = COALESCE(@MovVlrDesconto, 0),
         MovDtVencimento = COALESCE(DATE(@MovDtVencimento), '1900-01-01'), MovDtCadastro = COALESCE(DATE(@MovDtCadastro), '1900-01-01'),
         MovDtPagamento = COALESCE(DATE(@MovDtPagamento), '1900-01-01'),
         MovDtCancelamento = COALESCE(DATE(@MovDtCancelamento), '1900-01-01'),
         MovDtConciliacao = COALESCE(DATE(@MovDtConciliacao), '1900-01-01'), MovFlagBaixa = COALESCE(@MovFlagBaixa, 'N'),
         FlagSituacao = COALESCE(@FlagSituacao, 'A'), MovObservacoes = COALESCE(@MovObservacoes, '')
   WHERE MovCodigo = vMov;
  SELECT vAlt AS Codigo FROM DUAL WHERE vAlt <> 0;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiAlunoTurma()
BEGIN
  DELETE m, r FROM alunoturma a JOIN movimento m ON m.MovCodigo = a.MovCodigo LEFT JOIN areceber r ON r.RecCodigo = a.RecCodigo
   WHERE a.AltCodigo = @AltCodigo;
  DELETE FROM alunoturma WHERE AltCodigo = @AltCodigo;
END //

DELIMITER ;
