#!/usr/bin/env bash
# Stand-in for SQL Server: installs Debian's MariaDB when missing, starts it on 127.0.0.1 and makes
# the database repFileListCSV from 002_lorlaLio/src/repFileListCSV.sql, with the login
# filelist / filelist for it. The window reaches it through stubs/OleDb (MySqlConnector).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)

if ! command -v mariadbd >/dev/null 2>&1; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server
fi

if ! mariadb-admin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mariadbd-safe --bind-address=127.0.0.1 >/dev/null 2>&1 &)
  for _ in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
fi

if ! mariadb -e 'SELECT 1 FROM repFileListCSV.T_FILELIST LIMIT 1' >/dev/null 2>&1; then
  mariadb -e "CREATE DATABASE IF NOT EXISTS repFileListCSV CHARACTER SET utf8mb4"
  mariadb --default-character-set=utf8mb4 repFileListCSV < "$here/../002_lorlaLio/src/repFileListCSV.sql"
fi
mariadb -e "CREATE USER IF NOT EXISTS 'filelist'@'127.0.0.1' IDENTIFIED BY 'filelist';
  GRANT ALL ON repFileListCSV.* TO 'filelist'@'127.0.0.1'"
