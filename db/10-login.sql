-- stpWebLogon (Login.aspx.vb): reads @usulogin / @ususenha (also accepts @Usuario / @Senha) and returns the
-- user's profile description as PerDescricao; no row when login or password do not match (trailing blanks and
-- case ignored).
DELIMITER //
CREATE PROCEDURE stpWebLogon()
BEGIN
  DECLARE vLogin VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
  DECLARE vSenha VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
  SET vLogin = UPPER(TRIM(COALESCE(@usulogin, @Usuario, '')));
  SET vSenha = UPPER(TRIM(COALESCE(@ususenha, @Senha, '')));
  SELECT p.PerDescricao
    FROM sgusuario u
    JOIN sgperfil p ON p.PerCodigo = u.PerCodigo
   WHERE UPPER(TRIM(u.UsuLogin)) = vLogin
     AND UPPER(TRIM(u.UsuSenha)) = vSenha
     AND vLogin <> '';
END //
DELIMITER ;
