-- Schema of the time-attendance database that IDAccess.exe and RepIDX.exe read and write.
CREATE DATABASE IF NOT EXISTS ponto CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'ponto'@'127.0.0.1' IDENTIFIED BY 'ponto';
CREATE USER IF NOT EXISTS 'ponto'@'localhost' IDENTIFIED BY 'ponto';
GRANT ALL ON ponto.* TO 'ponto'@'127.0.0.1';
GRANT ALL ON ponto.* TO 'ponto'@'localhost';
USE ponto;

CREATE TABLE IF NOT EXISTS funcionarios (
  id INT AUTO_INCREMENT PRIMARY KEY,
  nome VARCHAR(100) NOT NULL,
  n_pis VARCHAR(20),
  cpf VARCHAR(20),
  n_identificador VARCHAR(20),
  estado TINYINT UNSIGNED NOT NULL DEFAULT 0,
  invisivel BOOLEAN NOT NULL DEFAULT 0,
  empresa_id INT,
  senha_equipamento VARCHAR(10),
  master BOOLEAN NOT NULL DEFAULT 0,
  n_provisorio VARCHAR(30)
);

CREATE TABLE IF NOT EXISTS funcionarios_digitais (
  id INT AUTO_INCREMENT PRIMARY KEY,
  funcionario_id INT,
  template_codigo VARCHAR(40),
  template LONGBLOB,
  dedo INT,
  master BOOLEAN NOT NULL DEFAULT 0,
  tipo_biometria INT,
  template_qualidade INT
);

CREATE TABLE IF NOT EXISTS configs (
  nome VARCHAR(60) PRIMARY KEY,
  valor VARCHAR(255)
);

-- RepIDX: the clock's settings, one row per equipment, and the companies tied to each equipment.
CREATE TABLE IF NOT EXISTS equipamentos_rep (
  equipamento INT PRIMARY KEY,
  ip VARCHAR(100),
  porta INT NOT NULL DEFAULT 443,
  chave_comunicacao INT UNSIGNED NOT NULL DEFAULT 1,
  verao_inicio DATE,
  verao_fim DATE,
  comunicacao_usb BOOLEAN NOT NULL DEFAULT 0,
  barras_digitos DECIMAL(4,0) NOT NULL DEFAULT 10,
  usuario VARCHAR(50),
  senha VARCHAR(50),
  numero_provisorio INT NOT NULL DEFAULT 0,
  nsr INT NOT NULL DEFAULT 0,
  tipo_formato_rfid INT NOT NULL DEFAULT 0,
  bloquear_teclado BOOLEAN NOT NULL DEFAULT 0,
  tipo_biometria INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS equipamentos_empresas (
  equipamento INT NOT NULL,
  empresa_id INT NOT NULL,
  PRIMARY KEY (equipamento, empresa_id)
);
