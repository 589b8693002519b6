#!/usr/bin/env bash
# Builds the site and the SQL Server stand-in, then starts MariaDB (its own instance under .run/),
# loads db/Rievocazioni.sql afresh, starts the stand-in, fastcgi-mono-server4 and nginx,
# and prints the site's address.
set -euo pipefail
cd "$(dirname "$0")/.."
RUN="$PWD/.run"
mkdir -p "$RUN"
for p in nginx mono sqlexpress mysqld; do
    if [ -f "$RUN/$p.pid" ]; then kill "$(cat "$RUN/$p.pid")" 2>/dev/null || true; rm -f "$RUN/$p.pid"; fi
done
sleep 1
dotnet build src -v q -nologo
dotnet build stubs/SqlExpress -v q -nologo

if [ ! -d "$RUN/db/mysql" ]; then
    mariadb-install-db --user=root --datadir="$RUN/db" --auth-root-authentication-method=socket > "$RUN/db-init.log"
fi
mariadbd --no-defaults --user=root --datadir="$RUN/db" --socket="$RUN/mysqld.sock" --pid-file="$RUN/mysqld.pid" \
    --skip-networking --lower-case-table-names=1 > "$RUN/mariadb.log" 2>&1 &
for i in $(seq 60); do [ -S "$RUN/mysqld.sock" ] && break; sleep 0.5; done
mariadb --no-defaults -S "$RUN/mysqld.sock" -uroot < db/Rievocazioni.sql

dotnet stubs/SqlExpress/bin/Debug/net10.0/SqlExpress.dll "$RUN/mysqld.sock" > "$RUN/sqlexpress.log" 2>&1 &
echo $! > "$RUN/sqlexpress.pid"
fastcgi-mono-server4 --applications=/:"$PWD/src" --socket=tcp:127.0.0.1:9000 > "$RUN/mono.log" 2>&1 &
echo $! > "$RUN/mono.pid"
nginx -p "$PWD/" -c host/nginx.conf -e "$RUN/nginx-error.log"

for i in $(seq 120); do
    curl -sf -o /dev/null http://127.0.0.1:8080/WebForm1.aspx && break
    sleep 1
done
curl -sf -o /dev/null http://127.0.0.1:8080/WebForm1.aspx
echo "Site: http://127.0.0.1:8080/WebForm1.aspx"
