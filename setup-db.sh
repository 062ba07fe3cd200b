#!/bin/sh
# Installs MariaDB when it is missing, starts it, creates the database and user ob0103
# (password ob0103) and loads src/DB/schema.sql. Run as root.
set -e
cd "$(dirname "$0")"
if [ ! -x /usr/sbin/mariadbd ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi
mariadb-admin ping >/dev/null 2>&1 || service mariadb start
mariadb <<'SQL'
CREATE DATABASE IF NOT EXISTS ob0103 CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'ob0103'@'localhost' IDENTIFIED BY 'ob0103';
CREATE USER IF NOT EXISTS 'ob0103'@'127.0.0.1' IDENTIFIED BY 'ob0103';
GRANT ALL ON ob0103.* TO 'ob0103'@'localhost';
GRANT ALL ON ob0103.* TO 'ob0103'@'127.0.0.1';
SQL
mariadb --default-character-set=utf8mb4 ob0103 < src/DB/schema.sql
echo "MariaDB is running with database ob0103"
