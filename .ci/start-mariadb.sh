#!/bin/bash
# Starts MariaDB on 127.0.0.1:3316 with its own data folder under /tmp, a test database and user,
# for 006's ODBC tests. Installs nothing; safe to run twice.
# ODBC connection string: Driver={MariaDB Unicode};Server=127.0.0.1;Port=3316;Database=almedextest;Uid=almedex;Pwd=almedex;
set -e
DIR=/tmp/almedex-mariadb
SOCK=$DIR/mysqld.sock
PORT=3316

# the Unicode driver of odbc-mariadb, registered through odbcinst if the package has not done it
if ! odbcinst -q -d -n "MariaDB Unicode" >/dev/null 2>&1; then
  printf '[MariaDB Unicode]\nDriver=libmaodbc.so\nDescription=MariaDB Connector/ODBC(Unicode)\n' > $DIR.odbcinst
  odbcinst -i -d -f $DIR.odbcinst >/dev/null
fi

if ! mariadb-admin --socket=$SOCK -uroot ping >/dev/null 2>&1; then
  if [ ! -d $DIR/data/mysql ]; then
    mkdir -p $DIR
    mariadb-install-db --no-defaults --user="$(id -un)" --datadir=$DIR/data --auth-root-authentication-method=socket --skip-test-db >$DIR/install.log 2>&1
  fi
  nohup mariadbd --no-defaults --user="$(id -un)" --datadir=$DIR/data --socket=$SOCK --port=$PORT \
    --bind-address=127.0.0.1 --character-set-server=utf8mb4 --pid-file=$DIR/mysqld.pid --log-error=$DIR/error.log >/dev/null 2>&1 &
  for i in $(seq 1 60); do
    mariadb-admin --socket=$SOCK -uroot ping >/dev/null 2>&1 && break
    sleep 0.5
  done
fi

mariadb --socket=$SOCK -uroot <<'SQL'
CREATE DATABASE IF NOT EXISTS almedextest CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'almedex'@'127.0.0.1' IDENTIFIED BY 'almedex';
CREATE USER IF NOT EXISTS 'almedex'@'localhost' IDENTIFIED BY 'almedex';
GRANT ALL ON almedextest.* TO 'almedex'@'127.0.0.1';
GRANT ALL ON almedextest.* TO 'almedex'@'localhost';
SQL
echo "MariaDB ready on 127.0.0.1:$PORT (database almedextest, user almedex)"
