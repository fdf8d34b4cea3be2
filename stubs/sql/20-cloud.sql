-- Stand-in for the program's cloud MySQL database (nube_applic at db.nube.example), loaded into
-- the local MariaDB by stubs/start so the program can be run and tested here. Idempotent.

CREATE DATABASE IF NOT EXISTS nube_applic CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
USE nube_applic;

CREATE TABLE IF NOT EXISTS DMXCLIENT (
  ID_Client  VARCHAR(50)  NOT NULL PRIMARY KEY,
  IdFiscal   VARCHAR(30)  NULL,
  Descrip    VARCHAR(150) NULL,
  Direc      VARCHAR(250) NULL,
  Telf       VARCHAR(50)  NULL,
  TelCel     VARCHAR(50)  NULL,
  Email      VARCHAR(150) NULL,
  Ciudad     VARCHAR(80)  NULL,
  Estado     VARCHAR(80)  NULL,
  Pais       VARCHAR(80)  NULL,
  Represent  VARCHAR(150) NULL,
  FechaAct   DATETIME     NULL,
  EsCanal    INT          NOT NULL DEFAULT 0,
  Status     INT          NOT NULL DEFAULT 0
) ENGINE=InnoDB;

CREATE TABLE IF NOT EXISTS DMXREGPROD (
  ID         INT          NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ID_Canal   VARCHAR(50)  NULL,
  ID_Client  VARCHAR(50)  NULL,
  Producto   VARCHAR(20)  NULL,
  VersProd   VARCHAR(20)  NULL,
  SeriProd   VARCHAR(100) NULL,
  FechaInst  DATETIME     NULL,
  FechaIni   DATETIME     NULL,
  FechaFin   DATETIME     NULL,
  DiasLic    INT          NULL,
  LicenSaint VARCHAR(50)  NULL,
  KeySaint   VARCHAR(100) NULL,
  MesCurso   VARCHAR(6)   NULL,
  Estacion   VARCHAR(100) NULL,
  Consultor  VARCHAR(150) NULL,
  UltValidac DATETIME     NULL,
  TipoLic    INT          NOT NULL DEFAULT 1,
  KEY IX_Lic_Seri (LicenSaint, SeriProd)
) ENGINE=InnoDB;

-- The test channel, the only row a fresh database holds.
INSERT IGNORE INTO DMXCLIENT
  (ID_Client, IdFiscal, Descrip, Direc, Telf, TelCel, Email, Ciudad, Estado, Pais, Represent,
   FechaAct, EsCanal, Status)
VALUES
  ('CANAL01', 'J-00000000-1', 'Canal de Prueba', 'Av. Principal 1', '0212-0000000',
   '0414-0000000', 'canal@example.com', 'Caracas', 'Distrito Capital', 'Venezuela',
   'Representante de Prueba', NOW(), 1, 1);

-- Anonymous accounts would match before nube_appuser for local connections.
DELETE FROM mysql.global_priv WHERE User = '';
FLUSH PRIVILEGES;

CREATE USER IF NOT EXISTS 'nube_appuser'@'%' IDENTIFIED BY 'YOUR_DB_PASSWORD';
CREATE USER IF NOT EXISTS 'nube_appuser'@'localhost' IDENTIFIED BY 'YOUR_DB_PASSWORD';
ALTER USER 'nube_appuser'@'%' IDENTIFIED BY 'YOUR_DB_PASSWORD';
ALTER USER 'nube_appuser'@'localhost' IDENTIFIED BY 'YOUR_DB_PASSWORD';
GRANT ALL PRIVILEGES ON nube_applic.* TO 'nube_appuser'@'%';
GRANT ALL PRIVILEGES ON nube_applic.* TO 'nube_appuser'@'localhost';
FLUSH PRIVILEGES;
