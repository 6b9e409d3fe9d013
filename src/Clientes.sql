-- Tables and view read by ConexaoClientesSqlServer, the direct SQL Server channel (T-SQL).

CREATE TABLE Clientes (
    CodCliente      INT IDENTITY(1, 1) PRIMARY KEY,
    Identificacao   VARCHAR(14) NOT NULL UNIQUE,   -- CNPJ or CPF, digits only
    Senha           VARCHAR(8) NOT NULL,
    Situacao        TINYINT NOT NULL DEFAULT 1      -- EStatus: 0 Inativo, 1 Ativo
);

CREATE TABLE Produtos (
    IdProduto       SMALLINT PRIMARY KEY,
    NomeProduto     VARCHAR(50) NOT NULL,
    DiasNovaChave   SMALLINT NOT NULL DEFAULT 0     -- days of a new key
);

-- Licences contracted by each customer for each product, and its special rule.
CREATE TABLE ClientesProdutos (
    CodCliente                  INT NOT NULL REFERENCES Clientes (CodCliente),
    IdProduto                   SMALLINT NOT NULL REFERENCES Produtos (IdProduto),
    LicencasContratadas         INT NOT NULL DEFAULT 0,
    RegraEspecial               BIT NOT NULL DEFAULT 0,
    DiasNovaChaveRegraEspecial  SMALLINT NULL,      -- with RegraEspecial: > 0 grants, 0 blocks
    PRIMARY KEY (CodCliente, IdProduto)
);

-- Activation keys recorded; each HD serial number holding a key uses one licence.
CREATE TABLE ChavesAtivacao (
    IdChave         INT IDENTITY(1, 1) PRIMARY KEY,
    CodCliente      INT NOT NULL REFERENCES Clientes (CodCliente),
    IdProduto       SMALLINT NOT NULL REFERENCES Produtos (IdProduto),
    NumeroSerialHd  INT NOT NULL,
    CodigoProduto   VARCHAR(50) NOT NULL,
    ChaveAtivacao   VARCHAR(100) NOT NULL,
    NumeroDias      SMALLINT NOT NULL,
    VersaoProduto   VARCHAR(20) NOT NULL,
    DataRegistro    DATETIME NOT NULL DEFAULT GETDATE()
);
GO

CREATE VIEW VW_TEMPLATES AS
    SELECT IdProduto, NomeProduto, DiasNovaChave FROM Produtos;
GO
