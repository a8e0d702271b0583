#!/usr/bin/env bash
# Starts MariaDB on 127.0.0.1:3306 and makes the test database and user the database tests use
# (DatabaseTests.vb): database landador_test, user landador / password landador.
# Run as root; safe to run again.
set -eu
if ! command -v mariadbd >/dev/null 2>&1 && ! command -v mysqld >/dev/null 2>&1 && [ ! -x /usr/sbin/mariadbd ] && [ ! -x /usr/sbin/mysqld ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi
if ! mysqladmin --protocol=socket -u root status >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || service mysql start >/dev/null 2>&1 || {
    mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
    (mysqld_safe --bind-address=127.0.0.1 >/dev/null 2>&1 &)
  }
  for i in $(seq 1 30); do
    mysqladmin --protocol=socket -u root status >/dev/null 2>&1 && break
    sleep 1
  done
fi
mysql --protocol=socket -u root <<'SQL'
CREATE DATABASE IF NOT EXISTS landador_test;
CREATE USER IF NOT EXISTS 'landador'@'127.0.0.1' IDENTIFIED BY 'landador';
CREATE USER IF NOT EXISTS 'landador'@'localhost' IDENTIFIED BY 'landador';
GRANT ALL PRIVILEGES ON landador_test.* TO 'landador'@'127.0.0.1';
GRANT ALL PRIVILEGES ON landador_test.* TO 'landador'@'localhost';
FLUSH PRIVILEGES;
SQL
