#!/bin/bash
# Starts MariaDB, loads the schema, builds src/ and serves the page at
# http://127.0.0.1:8080/StockCardMaterialPerDay.aspx (fastcgi-mono-server4 behind nginx).
# Run again, it stops what it started before and starts afresh.
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=$ROOT/.run
mkdir -p "$RUN/tmp"

for name in nginx fastcgi; do
  if [ -f "$RUN/$name.pid" ]; then
    pid=$(cat "$RUN/$name.pid")
    kill "$pid" 2>/dev/null || true
    while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
    rm -f "$RUN/$name.pid"
  fi
done

service mariadb start >/dev/null
mariadb -e "CREATE DATABASE IF NOT EXISTS stockcard CHARACTER SET utf8mb4;
  CREATE USER IF NOT EXISTS 'stockcard'@'%' IDENTIFIED BY 'stockcard';
  CREATE USER IF NOT EXISTS 'stockcard'@'localhost' IDENTIFIED BY 'stockcard';
  GRANT ALL ON stockcard.* TO 'stockcard'@'%';
  GRANT ALL ON stockcard.* TO 'stockcard'@'localhost';"
mariadb stockcard < db/schema.sql

dotnet build src -nologo -v quiet

export MONO_IOMAP=all
nohup fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
nohup nginx -p "$RUN" -c "$ROOT/conf/nginx.conf" -g 'daemon off;' > "$RUN/nginx.log" 2>&1 &
echo $! > "$RUN/nginx.pid"

for i in $(seq 1 90); do
  if curl -sf -o /dev/null "http://127.0.0.1:8080/StockCardMaterialPerDay.aspx?LangID=2&StaffID=1&StaffRoleID=1&InvenID=1"; then
    echo "Serving http://127.0.0.1:8080/StockCardMaterialPerDay.aspx?LangID=2&StaffID=1&StaffRoleID=1&InvenID=1"
    exit 0
  fi
  sleep 1
done
echo "The page did not answer; see $RUN/fastcgi.log" >&2
exit 1
