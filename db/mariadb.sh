#!/usr/bin/env bash
# Installs MariaDB (Debian's mariadb-server) when it is missing, starts it and loads the demo
# schema that the tests and the example read: user backend / backend_pw, database backend_demo.
set -e
if ! command -v mariadbd >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi
service mariadb start
mariadb <<'SQL'
DROP DATABASE IF EXISTS backend_demo;
CREATE DATABASE backend_demo;
CREATE USER IF NOT EXISTS 'backend'@'%' IDENTIFIED BY 'backend_pw';
GRANT ALL ON backend_demo.* TO 'backend'@'%';
USE backend_demo;
CREATE TABLE TVenta (fecha DATE NOT NULL, id INT NOT NULL PRIMARY KEY, total DOUBLE);
CREATE TABLE TCliente (codigoTCliente INT NOT NULL PRIMARY KEY, NOMBRE_CLIENTE VARCHAR(60) NOT NULL, saldo DECIMAL(10,2));
CREATE TABLE TDetalle (codigoTDetalle INT NOT NULL, linea INT NOT NULL, PRIMARY KEY (codigoTDetalle, linea));
CREATE VIEW VClienteSaldo AS SELECT NOMBRE_CLIENTE, saldo FROM TCliente;
SQL
