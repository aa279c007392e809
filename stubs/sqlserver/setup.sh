#!/bin/bash
# Installs and starts the stand-in for SQL Server (the OEE database server), see README.md:
#   - Debian packages it needs (only when missing),
#   - the PostgreSQL 15 cluster that does the real work (started with pg_ctlcluster, no systemd),
#   - the logins oee/oee (may create databases) and oeeread/oeeread (may not),
#   - the `master` database with compat.sql,
#   - the TDS server (tds_server.py) on 127.0.0.1:1433, in the background,
#   - FreeTDS registered in /etc/odbcinst.ini as the ODBC driver "SQL Server", with the ConfigDSN
#     setup library built from odbc_setup/configdsn.c,
#   - the sqlcmd stand-in in /usr/local/bin.
# Idempotent: run it again at any time (it restarts the TDS server with the current files).
# Must run as root. Usage: bash stubs/sqlserver/setup.sh
set -euo pipefail

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
PREFIX=/usr/local/lib/sqlserver-standin
RUNDIR=/run/sqlserver-standin
LOGDIR=/var/log/sqlserver-standin
PIDFILE="$RUNDIR/tds_server.pid"
LOGFILE="$LOGDIR/tds_server.log"
PGVER=15
PGCLUSTER=main
TDS_PORT=1433
PY=/usr/bin/python3

say() { echo "sqlserver-standin: $*"; }
die() { echo "sqlserver-standin: ERROR: $*" >&2; exit 1; }

[ "$(id -u)" = 0 ] || die "run as root"

# ---- packages ----------------------------------------------------------------------------------
need=()
for p in postgresql-$PGVER postgresql-client-$PGVER python3 python3-psycopg2 tdsodbc unixodbc \
         unixodbc-dev odbcinst gcc libc6-dev; do
    if ! dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed"; then
        need+=("$p")
    fi
done
if [ ${#need[@]} -gt 0 ]; then
    say "installing ${need[*]}"
    export DEBIAN_FRONTEND=noninteractive
    apt-get update -qq
    apt-get install -y -qq --no-install-recommends "${need[@]}" >/dev/null
fi

# ---- PostgreSQL cluster ------------------------------------------------------------------------
if ! pg_lsclusters -h 2>/dev/null | awk -v v=$PGVER -v c=$PGCLUSTER '$1==v && $2==c {f=1} END {exit !f}'; then
    say "creating PostgreSQL cluster $PGVER/$PGCLUSTER"
    pg_createcluster --locale=C.UTF-8 $PGVER $PGCLUSTER >/dev/null
fi
PGPORT="$(pg_lsclusters -h | awk -v v=$PGVER -v c=$PGCLUSTER '$1==v && $2==c {print $3}')"
if ! pg_lsclusters -h | awk -v v=$PGVER -v c=$PGCLUSTER '$1==v && $2==c && $4 ~ /online/ {f=1} END {exit !f}'; then
    say "starting PostgreSQL $PGVER/$PGCLUSTER on port $PGPORT"
    pg_ctlcluster $PGVER $PGCLUSTER start
fi
for _ in $(seq 1 60); do
    pg_isready -q -h 127.0.0.1 -p "$PGPORT" && break
    sleep 0.5
done
pg_isready -q -h 127.0.0.1 -p "$PGPORT" || die "PostgreSQL does not accept connections on 127.0.0.1:$PGPORT"

pgsql() { runuser -u postgres -- psql -X -q -v ON_ERROR_STOP=1 -p "$PGPORT" "$@"; }

# ---- logins ------------------------------------------------------------------------------------
pgsql -d postgres <<'SQL'
DO $$
BEGIN
    IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'oee') THEN
        CREATE ROLE oee;
    END IF;
    IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'oeeread') THEN
        CREATE ROLE oeeread;
    END IF;
END
$$;
ALTER ROLE oee WITH LOGIN CREATEDB NOSUPERUSER PASSWORD 'oee';
ALTER ROLE oeeread WITH LOGIN NOCREATEDB NOSUPERUSER PASSWORD 'oeeread';
SQL

# ---- master ------------------------------------------------------------------------------------
if [ "$(pgsql -d postgres -Atc "SELECT 1 FROM pg_database WHERE datname = 'master'")" != 1 ]; then
    say "creating database master"
    pgsql -d postgres -c "CREATE DATABASE master TEMPLATE template0 ENCODING 'UTF8' LC_COLLATE 'C.UTF-8' LC_CTYPE 'C.UTF-8'"
fi
if ! out="$(pgsql -d master < "$HERE/compat.sql" 2>&1)"; then
    echo "$out" >&2
    die "compat.sql failed in master"
fi
pgsql -d master -c "ALTER DATABASE master SET search_path = dbo, public"

# ---- files -------------------------------------------------------------------------------------
mkdir -p "$PREFIX" "$RUNDIR" "$LOGDIR"
for f in tds_server.py tsql.py tds_client.py compat.sql sqlcmd; do
    install -m 0644 "$HERE/$f" "$PREFIX/$f.new"
    mv -f "$PREFIX/$f.new" "$PREFIX/$f"
done
chmod 0755 "$PREFIX/tds_server.py" "$PREFIX/sqlcmd"
ln -sfn "$PREFIX/sqlcmd" /usr/local/bin/sqlcmd

# ---- ODBC: setup library and driver registration -----------------------------------------------
cc -O2 -Wall -shared -fPIC -o "$PREFIX/libsqlsrvsetup.so.new" "$HERE/odbc_setup/configdsn.c" -lodbcinst
mv -f "$PREFIX/libsqlsrvsetup.so.new" "$PREFIX/libsqlsrvsetup.so"

TDSODBC="$(dpkg -L tdsodbc 2>/dev/null | grep '/libtdsodbc\.so$' | head -n1 || true)"
[ -n "$TDSODBC" ] || TDSODBC="$(ls /usr/lib/*/odbc/libtdsodbc.so 2>/dev/null | head -n1 || true)"
[ -n "$TDSODBC" ] && [ -f "$TDSODBC" ] || die "libtdsodbc.so not found (package tdsodbc)"

"$PY" - "$TDSODBC" "$PREFIX/libsqlsrvsetup.so" <<'PYEOF'
# Writes the [SQL Server] section of /etc/odbcinst.ini, keeping every other section as it is.
import os, re, sys
path = "/etc/odbcinst.ini"
driver, setup = sys.argv[1], sys.argv[2]
section = ["[SQL Server]",
           "Description = FreeTDS, standing in for the SQL Server ODBC driver",
           "Driver = " + driver,
           "Setup = " + setup,
           "UsageCount = 1",
           ""]
lines = open(path).read().splitlines() if os.path.exists(path) else []
out, skip = [], False
for line in lines:
    m = re.match(r"^\s*\[(.*)\]\s*$", line)
    if m:
        skip = m.group(1).strip().lower() == "sql server"
    if not skip:
        out.append(line)
while out and not out[-1].strip():
    out.pop()
if out:
    out.append("")
out.extend(section)
tmp = path + ".tmp"
with open(tmp, "w") as f:
    f.write("\n".join(out))
os.chmod(tmp, 0o644)
os.replace(tmp, path)
PYEOF

# ---- TDS server --------------------------------------------------------------------------------
if [ -f "$PIDFILE" ]; then
    old="$(cat "$PIDFILE" 2>/dev/null || true)"
    if [ -n "$old" ] && [ -r "/proc/$old/cmdline" ] && tr '\0' ' ' < "/proc/$old/cmdline" | grep -q tds_server.py; then
        say "stopping the running TDS server (pid $old)"
        kill "$old" 2>/dev/null || true
        for _ in $(seq 1 50); do
            [ -d "/proc/$old" ] || break
            sleep 0.2
        done
        [ -d "/proc/$old" ] && kill -9 "$old" 2>/dev/null || true
    fi
    rm -f "$PIDFILE"
fi
port_busy() { "$PY" -c "import socket,sys; s=socket.socket(); s.settimeout(1); sys.exit(0 if s.connect_ex(('127.0.0.1', $TDS_PORT)) == 0 else 1)"; }
for _ in $(seq 1 25); do
    port_busy || break
    sleep 0.2
done
port_busy && die "127.0.0.1:$TDS_PORT is in use by another process (not started by this script)"

say "starting the TDS server on 127.0.0.1:$TDS_PORT (log $LOGFILE)"
TDS_PG_PORT="$PGPORT" setsid "$PY" "$PREFIX/tds_server.py" --host 127.0.0.1 --port "$TDS_PORT" \
    --log "$LOGFILE" --pidfile "$PIDFILE" </dev/null >>"$LOGDIR/tds_server.out" 2>&1 &

ok=
for _ in $(seq 1 60); do
    if "$PY" "$PREFIX/sqlcmd" -S localhost -U oee -P oee -Q "SELECT 1" >/dev/null 2>&1; then
        ok=1
        break
    fi
    sleep 0.5
done
[ -n "$ok" ] || { tail -n 20 "$LOGDIR/tds_server.out" "$LOGFILE" >&2 || true; die "the TDS server does not answer"; }
say "ready: SQL Server stand-in on 127.0.0.1:$TDS_PORT (login oee/oee), PostgreSQL port $PGPORT, ODBC driver 'SQL Server' -> $TDSODBC"
