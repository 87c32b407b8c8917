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
