#!/usr/bin/env bash
# Readies MariaDB for the tests and the example: installs it from Debian when missing, starts it
# when it is not running, creates the database and its user, and loads src/esquema.sql.
set -euo pipefail
cd "$(dirname "$0")"
BD_PUERTO=${BD_PUERTO:-3306}
BD_USUARIO=${BD_USUARIO:-backupstudio}
BD_CONTRASENIA=${BD_CONTRASENIA:-backupstudio}
BD_NOMBRE=${BD_NOMBRE:-backupstudio}

if ! command -v mysqld_safe >/dev/null; then
    export DEBIAN_FRONTEND=noninteractive
    apt-get update -qq && apt-get install -y -qq mariadb-server >/dev/null
fi
if ! mysqladmin ping >/dev/null 2>&1; then
    (mysqld_safe --port="$BD_PUERTO" >/dev/null 2>&1 &)
    for _ in $(seq 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql <<SQL
CREATE DATABASE IF NOT EXISTS \`$BD_NOMBRE\`;
CREATE USER IF NOT EXISTS '$BD_USUARIO'@'localhost' IDENTIFIED BY '$BD_CONTRASENIA';
CREATE USER IF NOT EXISTS '$BD_USUARIO'@'127.0.0.1' IDENTIFIED BY '$BD_CONTRASENIA';
GRANT ALL ON \`$BD_NOMBRE\`.* TO '$BD_USUARIO'@'localhost', '$BD_USUARIO'@'127.0.0.1';
SQL
mysql "$BD_NOMBRE" < src/esquema.sql
