-- The tables that oLotacao queries, with the columns its SQL names.
CREATE TABLE LOTACAO (
    lotCodEmpresa  varchar(10) NOT NULL,
    lotCodLotacao  varchar(20) NOT NULL,
    lotDenominacao varchar(60) NOT NULL,
    lotTipoLotacao smallint    NOT NULL,
    lotNodoPai     varchar(20),
    lotChaveAcesso varchar(20),
    PRIMARY KEY (lotCodEmpresa, lotCodLotacao)
);

CREATE TABLE EMPRESA_DESCRITOR (
    dcrCodEmpresa  varchar(10) PRIMARY KEY,
    dcrCodEmpLotac varchar(10) NOT NULL
);

CREATE TABLE SIS_USUARIO_PERFIL (
    CodUsuario varchar(20) NOT NULL,
    CodPerfil  varchar(20) NOT NULL
);

CREATE TABLE SIS_PERFIL_LOTACAO (
    CodPerfil  varchar(20) NOT NULL,
    CodEmpresa varchar(10) NOT NULL,
    NroFilial  smallint    NOT NULL,
    CodLotacao varchar(20) NOT NULL
);
