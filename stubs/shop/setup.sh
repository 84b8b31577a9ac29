#!/bin/bash
# Replacement for the online shop: creates its database `shop` (user shop/shop on 127.0.0.1) in the
# running MariaDB (as root through /run/mysqld/mysqld.sock) and loads schema.sql and data.sql afresh.
# Usage: bash stubs/shop/setup.sh [database]
set -e
DB="${1:-shop}"
HERE="$(cd "$(dirname "$0")" && pwd)"
SOCK=/run/mysqld/mysqld.sock
mariadb -S "$SOCK" -u root <<SQL
DROP DATABASE IF EXISTS \`$DB\`;
CREATE DATABASE \`$DB\` CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
CREATE USER IF NOT EXISTS 'shop'@'127.0.0.1' IDENTIFIED BY 'shop';
CREATE USER IF NOT EXISTS 'shop'@'localhost' IDENTIFIED BY 'shop';
GRANT ALL PRIVILEGES ON \`$DB\`.* TO 'shop'@'127.0.0.1';
GRANT ALL PRIVILEGES ON \`$DB\`.* TO 'shop'@'localhost';
FLUSH PRIVILEGES;
SQL
mariadb -S "$SOCK" -u root "$DB" < "$HERE/schema.sql"
mariadb -S "$SOCK" -u root "$DB" < "$HERE/data.sql"
echo "shop database '$DB' ready (user shop/shop on 127.0.0.1:3306)"
