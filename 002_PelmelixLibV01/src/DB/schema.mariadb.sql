-- Tabelas que a biblioteca lê e grava (MariaDB/MySQL). Pode ser carregado de novo sem perder dados:
--   mysql -uroot <banco> < 002_PelmelixLibV01/src/DB/schema.mariadb.sql
-- Toda tabela gravada por DBLiveDao tem chave primária (o command builder usa concorrência otimista).

-- DB/DBSequence.vb: um contador por nome.
CREATE TABLE IF NOT EXISTS tsequence (
  NomSequence VARCHAR(100) NOT NULL PRIMARY KEY,
  ValSequence INT NOT NULL
);

-- AppData: configurações globais.
CREATE TABLE IF NOT EXISTS tappdata (
  NidAppData INT NOT NULL PRIMARY KEY,
  NomKey VARCHAR(100) NOT NULL,
  DESVALUE VARCHAR(1000) NULL,
  NUMVALUE DECIMAL(30,10) NULL,
  DATVALUE DATETIME NULL,
  DESOBJECT TEXT NULL
);

-- AppUserData: configurações por id de usuário.
CREATE TABLE IF NOT EXISTS tappuserdata (
  NidAppUserData INT NOT NULL PRIMARY KEY,
  NidUsuario INT NOT NULL,
  NomKey VARCHAR(100) NOT NULL,
  DESVALUE VARCHAR(1000) NULL,
  NUMVALUE DECIMAL(30,10) NULL,
  DATVALUE DATETIME NULL,
  DESOBJECT TEXT NULL
);

-- UserData: configurações por usuário do sistema operacional.
CREATE TABLE IF NOT EXISTS tuserdata (
  NidUserData INT NOT NULL PRIMARY KEY,
  DesUserName VARCHAR(100) NOT NULL,
  NomKey VARCHAR(100) NOT NULL,
  DESVALUE VARCHAR(1000) NULL,
  NUMVALUE DECIMAL(30,10) NULL,
  DATVALUE DATETIME NULL,
  DESOBJECT TEXT NULL
);

-- EstabelecimentoData: configurações por estabelecimento.
CREATE TABLE IF NOT EXISTS testabelecimentodata (
  NidEstabelecimentoData INT NOT NULL PRIMARY KEY,
  NidEstabelecimento INT NOT NULL,
  NomKey VARCHAR(100) NOT NULL,
  DESVALUE VARCHAR(1000) NULL,
  NUMVALUE DECIMAL(30,10) NULL,
  DATVALUE DATETIME NULL,
  DESOBJECT TEXT NULL
);

-- Controls/ComboBoxPessoa.vb: tabela padrão de pessoas.
CREATE TABLE IF NOT EXISTS tpessoa (
  NidPessoa INT NOT NULL PRIMARY KEY,
  NomPessoa VARCHAR(200) NOT NULL
);
