#!/bin/bash
# Starts an FTP server (Debian's python3-pyftpdlib) on 127.0.0.1:2121 with its own folder under /tmp
# and a test user, for fe_pdv (011) and config_fe_pdv (017). Installs nothing; safe to run twice.
# In a config_*.php: $url = '127.0.0.1:2121'; $utente = 'fepdv'; $password = 'fepdv';
set -e
DIR=/tmp/fe_pdv_ftp
PORT=2121
mkdir -p $DIR/root/send/fe $DIR/root/receive/fe/pdv_result $DIR/root/receive/fe/sdi_result
cd $DIR  # the server keeps its working folder: one that stays
if ! (exec 3<>/dev/tcp/127.0.0.1/$PORT) 2>/dev/null; then
  nohup /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p $PORT -w -d $DIR/root -u fepdv -P fepdv \
    >$DIR/server.log 2>&1 &
  for i in $(seq 1 40); do
    (exec 3<>/dev/tcp/127.0.0.1/$PORT) 2>/dev/null && break
    sleep 0.25
  done
fi
echo "FTP ready on 127.0.0.1:$PORT (folder $DIR/root, user fepdv, password fepdv)"
