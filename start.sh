#!/usr/bin/env bash
# Builds everything and starts MariaDB (fresh database from db/), the SQL Server stand-in, both web apps and nginx.
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
RUN=/tmp/daldalin
export MONO_IOMAP=all

# Stop what an earlier start left running.
for p in "$RUN"/*.pid; do [ -f "$p" ] && kill "$(cat "$p")" 2>/dev/null || true; done
sleep 1
rm -rf "$RUN/mariadb" "$RUN/digitalizacao"; mkdir -p "$RUN/digitalizacao"
ln -sfn "$RUN/digitalizacao" "$ROOT/DaldaLin/src/digitalizacao"

dotnet build "$ROOT/DaldaLin.sln" -nologo -v q

# MariaDB on its own data folder; mixed-case table names in the code need lower_case_table_names=1.
mariadb-install-db --user=root --datadir="$RUN/mariadb" >/dev/null
mariadbd --user=root --datadir="$RUN/mariadb" --socket="$RUN/mysqld.sock" --port=3307 --bind-address=127.0.0.1 \
  --lower_case_table_names=1 --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
  --pid-file="$RUN/mariadb.pid" >"$RUN/mariadb.log" 2>&1 &
for i in $(seq 60); do mariadb-admin -S "$RUN/mysqld.sock" ping >/dev/null 2>&1 && break; sleep 1; done
mariadb -S "$RUN/mysqld.sock" -e "CREATE DATABASE daldalin; CREATE USER 'daldalin'@'localhost' IDENTIFIED BY 'daldalin'; GRANT ALL ON daldalin.* TO 'daldalin'@'localhost';"
for f in "$ROOT"/db/*.sql; do mariadb -S "$RUN/mysqld.sock" daldalin < "$f"; done

# The SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:1433, handing requests to MariaDB.
MARIADB_PORT=3307 nohup dotnet "$ROOT/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" >"$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"

# Each web root behind fastcgi-mono-server4, nginx in front; nginx sends every spelling of a page name to its file.
nohup fastcgi-mono-server4 /applications=/:"$ROOT/DaldaLin/src/" /socket=tcp:127.0.0.1:9000 >"$RUN/daldalin.log" 2>&1 &
echo $! > "$RUN/daldalin.pid"
nohup fastcgi-mono-server4 /applications=/:"$ROOT/RenvoDex/src/" /socket=tcp:127.0.0.1:9001 >"$RUN/renvodex.log" 2>&1 &
echo $! > "$RUN/renvodex.pid"
site() {
  cat <<CONF
  server {
    listen 127.0.0.1:$1;
    root $2;
    charset utf-8;
$(for f in "$2"/*.aspx; do n=${f##*/}; echo "    rewrite (?i)^/${n%.aspx}\\.aspx\$ /$n last;"; done)
    location = / { return 302 /$3; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$4;
    }
  }
CONF
}
cat > "$RUN/nginx.conf" <<CONF
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
  access_log off;
  client_max_body_size 20m;
$(site 8080 "$ROOT/DaldaLin/src" default.htm 9000)
$(site 8081 "$ROOT/RenvoDex/src" index.aspx 9001)
}
CONF
nginx -c "$RUN/nginx.conf" -p "$RUN"

for i in $(seq 120); do curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && break; sleep 1; done
echo "DaldaLin: http://127.0.0.1:8080/ (login ADMIN / ADMIN)"
echo "RenvoDex: http://127.0.0.1:8081/"
exit 0
