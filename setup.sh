#!/usr/bin/env bash
# One install step for the start and test commands: Debian's packages and the ja_JP.UTF-8 locale,
# PostgreSQL started with the election database (src/schema.sql) and the registry database
# (stubs/registry.sql) made when they are not there yet, the program and the stand-ins built, the
# Oracle stand-in put beside the program and the SQL Server stand-in started.
set -e
cd "$(dirname "$0")"
pkgs="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-oracle4.0-cil
      libmono-i18n-cjk4.0-cil xvfb xauth locales postgresql xdg-utils fonts-ipafont-gothic"
if ! dpkg -s $pkgs >/dev/null 2>&1; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $pkgs >/dev/null
fi
if ! locale -a | grep -qx ja_JP.utf8; then
    sed -i 's/^# *\(ja_JP.UTF-8 UTF-8\)/\1/' /etc/locale.gen && locale-gen >/dev/null
fi
pg_ctlcluster $(pg_lsclusters -h | awk 'NR==1 {print $1, $2}') start >/dev/null 2>&1 || true
until pg_isready -q; do sleep 0.5; done

# make_db ROLE PASSWORD DATABASE FILE...: the role and database, and the files loaded once.
make_db() {
    local role=$1 pwd=$2 db=$3; shift 3
    su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = '$db'\"" | grep -q 1 && return
    su postgres -c "psql -qc \"CREATE ROLE \\\"$role\\\" LOGIN PASSWORD '$pwd'\"" 2>/dev/null || true
    su postgres -c "createdb -E UTF8 -T template0 --locale=C -O '$role' '$db'"
    for f in "$@"; do PGPASSWORD=$pwd psql -q -v ON_ERROR_STOP=1 -h localhost -U "$role" -d "$db" -f "$f"; done
}
setting() { sed -n "s/^$1 *= *//p" src/接続.txt | tr -d '\r '; }
make_db "$(setting UID)" "$(setting PWD)" "$(setting DB)" src/schema.sql stubs/sqlserver.sql
make_db USER_ID PASSWORD SAMPLEDB stubs/registry.sql
su postgres -c "psql -qc 'ALTER DATABASE \"SAMPLEDB\" SET search_path = public, pg_catalog'"

for p in src stubs/SqlServer stubs/OracleInProcServer; do dotnet build -nologo -v q "$p" >/dev/null || dotnet build -nologo -v q "$p"; done
cp stubs/OracleInProcServer/bin/Debug/net48/*.dll src/bin/Debug/net48/

# The SQL Server stand-in on port 1433 of this machine, when it is not running yet.
if ! pgrep -f SqlServer/bin/Debug/net48/SqlServer.exe >/dev/null; then
    nohup mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 1433 >/tmp/sqlserver-stand-in.log 2>&1 &
    until (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; do sleep 0.2; done
fi
