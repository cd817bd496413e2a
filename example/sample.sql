-- Sample data for the example: company 1 with units of both types (1 synthetic, 0 analytic), and
-- user OPERADOR whose profile FINANCEIRO grants the finance units on branch 1.
INSERT INTO EMPRESA_DESCRITOR VALUES ('1', '1');
INSERT INTO LOTACAO VALUES
    ('1', '1',   'Administração',    1, '',   'ADM'),
    ('1', '11',  'Financeiro',       1, '1',  'FIN'),
    ('1', '111', 'Contas a Pagar',   0, '11', 'CAP'),
    ('1', '112', 'Contas a Receber', 0, '11', 'CAR'),
    ('1', '2',   'Operações',        1, '',   'OPE'),
    ('1', '21',  'Produção',         0, '2',  'PRD');
INSERT INTO SIS_USUARIO_PERFIL VALUES ('OPERADOR', 'FINANCEIRO');
INSERT INTO SIS_PERFIL_LOTACAO VALUES
    ('FINANCEIRO', '1', 1, '11'),
    ('FINANCEIRO', '1', 1, '111'),
    ('FINANCEIRO', '1', 1, '112');
