-- Procedures of the mobile page (RenvoDex/src/index.aspx.vb); StpWebRelBalanceteAnual also serves the report
-- RelBalanceteAnual. An account's balance counts the paid (MovFlagBaixa 'S'), active movements: receipts (TmoCodigo 1)
-- add, payments (2) subtract, each worth MovValor + MovVlrJuros + MovVlrEncargos - MovVlrDesconto.
DELIMITER //
-- stpWebLogin (index.aspx.vb): one row, Autentica 'S' when @login / @senha match a user, else 'N'.
CREATE OR REPLACE PROCEDURE stpWebLogin()
BEGIN
  DECLARE vLogin VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@login, ''));
  DECLARE vSenha VARCHAR(100) CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci DEFAULT TRIM(COALESCE(@senha, ''));
  SELECT IF(COUNT(*) > 0, 'S', 'N') AS Autentica FROM sgusuario
   WHERE TRIM(UsuLogin) = vLogin AND TRIM(UsuSenha) = vSenha AND vLogin <> '';
END //

-- StpmobileContabanco (index.aspx.vb): each active account with its code (typed in the annual balance) and balance.
CREATE OR REPLACE PROCEDURE StpmobileContabanco()
BEGIN
  SELECT cb.CbcCodigo AS Codigo, CONCAT(bc.BcnDescricao, ' ', ag.AgeDescricao, ' ', cb.CbcDescricao) AS Conta,
         CAST(COALESCE((SELECT SUM(IF(m.TmoCodigo = 1, 1, -1) * (m.MovValor + m.MovVlrJuros + m.MovVlrEncargos - m.MovVlrDesconto))
                          FROM movimento m WHERE m.CbcCodigo = cb.CbcCodigo AND m.MovFlagBaixa = 'S' AND m.FlagSituacao = 'A'), 0)
              AS DECIMAL(19,2)) AS Saldo
    FROM contabanco cb JOIN agencia ag ON ag.AgeCodigo = cb.AgeCodigo JOIN banco bc ON bc.BcnCodigo = ag.BcnCodigo
   WHERE cb.FlagSituacao = 'A'
   ORDER BY Conta;
END //

-- StpWebRelBalanceteAnual (index.aspx.vb, RelBalanceteAnual.aspx.vb): for year @Ano and account @Conta
-- (0 = all), per month the receipts and payments paid in it and the balance at its end.
CREATE OR REPLACE PROCEDURE StpWebRelBalanceteAnual()
BEGIN
  DECLARE vAno INT DEFAULT CAST(CONCAT('0', COALESCE(@Ano, '')) AS INT);
  DECLARE vConta INT DEFAULT CAST(CONCAT('0', COALESCE(@Conta, '')) AS INT);
  SELECT ELT(s.seq, 'Jan', 'Fev', 'Mar', 'Abr', 'Mai', 'Jun', 'Jul', 'Ago', 'Set', 'Out', 'Nov', 'Dez') AS Mes,
         CAST(COALESCE(SUM(IF(m.TmoCodigo = 1 AND YEAR(m.Dt) = vAno AND MONTH(m.Dt) = s.seq, m.Valor, 0)), 0) AS DECIMAL(19,2)) AS Receitas,
         CAST(COALESCE(SUM(IF(m.TmoCodigo = 2 AND YEAR(m.Dt) = vAno AND MONTH(m.Dt) = s.seq, m.Valor, 0)), 0) AS DECIMAL(19,2)) AS Despesas,
         CAST(COALESCE(SUM(IF(m.Dt < MAKEDATE(vAno, 1) + INTERVAL s.seq MONTH, IF(m.TmoCodigo = 1, m.Valor, -m.Valor), 0)), 0) AS DECIMAL(19,2)) AS Saldo
    FROM seq_1_to_12 s
    LEFT JOIN (SELECT TmoCodigo, MovDtPagamento AS Dt, MovValor + MovVlrJuros + MovVlrEncargos - MovVlrDesconto AS Valor
                 FROM movimento WHERE MovFlagBaixa = 'S' AND FlagSituacao = 'A' AND (vConta = 0 OR CbcCodigo = vConta)) m ON 1 = 1
   GROUP BY s.seq ORDER BY s.seq;
END //
DELIMITER ;
