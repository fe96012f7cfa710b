-- Access control: profiles (CadAcessoPerfil), users (CadAcessoUsuario), screen permissions (CadAcesso).
-- @FunCodigo on sgacesso is a module code (all its screens) or a screen code.
DELIMITER //
CREATE OR REPLACE PROCEDURE stpWebMostraSgPerfil()
BEGIN
  DECLARE vPer VARCHAR(10) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@PerCodigo, ''));
  SELECT PerCodigo, PerDescricao FROM sgperfil WHERE vPer = '' OR PerCodigo = vPer ORDER BY PerDescricao;
END //

CREATE OR REPLACE PROCEDURE stpWebGravaSgPerfil()
BEGIN
  DECLARE vPer VARCHAR(10) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@PerCodigo, ''));
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO sgperfil (PerCodigo, PerDescricao, NivCodigo, SnvCodigo, EstCodigo)
    VALUES (vPer, TRIM(COALESCE(@PerDescricao, '')), COALESCE(@NivCodigo, 1), COALESCE(@SnvCodigo, 1), COALESCE(@EstCodigo, 1));
  ELSE
    UPDATE sgperfil SET PerDescricao = TRIM(COALESCE(@PerDescricao, '')), NivCodigo = COALESCE(@NivCodigo, 1),
           SnvCodigo = COALESCE(@SnvCodigo, 1), EstCodigo = COALESCE(@EstCodigo, 1)
     WHERE PerCodigo = vPer;
  END IF;
  SELECT vPer AS Codigo;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiSgPerfil()
BEGIN
  DECLARE vPer VARCHAR(10) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@PerCodigo, ''));
  DELETE FROM sgacesso WHERE PerCodigo = vPer;
  DELETE FROM sgperfil WHERE PerCodigo = vPer;
END //

-- Grid cells 1-4: login, name, an empty hidden cell, profile description (CadAcessoUsuario.aspx.vb).
CREATE OR REPLACE PROCEDURE stpWebMostraSgUsuario()
BEGIN
  SELECT u.UsuLogin, u.UsuNome, COALESCE(p.PerDescricao, '') AS PerDescricao
    FROM sgusuario u LEFT JOIN sgperfil p ON p.PerCodigo = u.PerCodigo ORDER BY u.UsuLogin;
END //

CREATE OR REPLACE PROCEDURE stpWebGravaSgUsuario()
BEGIN
  DECLARE vLogin VARCHAR(20) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@UsuLogin, ''));
  IF @FlagIncAtu = 'I' THEN
    INSERT INTO sgusuario (UsuLogin, UsuNome, UsuSenha, PerCodigo)
    VALUES (vLogin, TRIM(COALESCE(@UsuNome, '')), TRIM(COALESCE(@UsuSenha, '')), TRIM(COALESCE(@PerCodigo, '')));
  ELSE
    UPDATE sgusuario SET UsuNome = TRIM(COALESCE(@UsuNome, '')),
           UsuSenha = IF(TRIM(COALESCE(@UsuSenha, '')) = '', UsuSenha, TRIM(@UsuSenha)),
           PerCodigo = TRIM(COALESCE(@PerCodigo, ''))
     WHERE UsuLogin = vLogin;
  END IF;
  SELECT vLogin AS Codigo;
END //

CREATE OR REPLACE PROCEDURE stpWebExcluiSgUsuario()
BEGIN
  DECLARE vLogin VARCHAR(20) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@UsuLogin, ''));
  DELETE FROM sgusuario WHERE UsuLogin = vLogin;
END //

-- The profile's rows for the module's (or the one) screen; no result set for a profile that is not one (TODOS),
-- so the page hides the grid.
CREATE OR REPLACE PROCEDURE stpWebMostraSgAcesso()
BEGIN
  DECLARE vPer VARCHAR(10) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@PerCodigo, ''));
  DECLARE vFun VARCHAR(30) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@FunCodigo, ''));
  IF EXISTS (SELECT 1 FROM sgperfil WHERE PerCodigo = vPer) THEN
    SELECT a.FunCodigo, f.FunDescricao, a.Inclusao, a.Alteracao, a.Consulta, a.Exclusao, a.Tela
      FROM sgacesso a JOIN sgfuncao f ON f.FunCodigo = a.FunCodigo
     WHERE a.PerCodigo = vPer AND (f.ModCodigo = vFun OR f.FunCodigo = vFun)
     ORDER BY f.FunCodigo;
  END IF;
END //

-- Upsert (the page always sends 'A'): adds the missing rows of the screens (blank flag = 'F') and sets the flags
-- given on the existing ones (blank flag = unchanged).
CREATE OR REPLACE PROCEDURE stpWebGravaSgAcesso()
BEGIN
  DECLARE vPer VARCHAR(10) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@PerCodigo, ''));
  DECLARE vFun VARCHAR(30) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@FunCodigo, ''));
  DECLARE vInc, vAlt, vCon, vExc, vTel VARCHAR(1) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT '';
  SET vInc = TRIM(COALESCE(@Inclusao, '')), vAlt = TRIM(COALESCE(@Alteracao, '')), vCon = TRIM(COALESCE(@Consulta, '')),
      vExc = TRIM(COALESCE(@Exclusao, '')), vTel = TRIM(COALESCE(@Tela, ''));
  INSERT INTO sgacesso (PerCodigo, FunCodigo, Inclusao, Alteracao, Consulta, Exclusao, Tela)
  SELECT p.PerCodigo, f.FunCodigo, IF(vInc = '', 'F', vInc), IF(vAlt = '', 'F', vAlt), IF(vCon = '', 'F', vCon),
         IF(vExc = '', 'F', vExc), IF(vTel = '', 'F', vTel)
    FROM sgperfil p JOIN sgfuncao f ON f.ModCodigo = vFun OR f.FunCodigo = vFun
   WHERE p.PerCodigo = vPer
  ON DUPLICATE KEY UPDATE Inclusao = IF(vInc = '', Inclusao, vInc), Alteracao = IF(vAlt = '', Alteracao, vAlt),
     Consulta = IF(vCon = '', Consulta, vCon), Exclusao = IF(vExc = '', Exclusao, vExc), Tela = IF(vTel = '', Tela, vTel);
  SELECT vFun AS Codigo;
END //
DELIMITER ;
