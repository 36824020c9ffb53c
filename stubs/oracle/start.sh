#!/usr/bin/env bash
# Stand-in for the suite's Oracle server: installs nothing. Starts the PostgreSQL that is installed,
# makes the role and database that src/INI/初期設定.xml names (once), loads src/SQL/schema.sql and adds
# what Oracle has built in and PostgreSQL lacks for this program's SQL.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
schema="$here/../../src/SQL/schema.sql"
service postgresql start >/dev/null 2>&1 || pg_ctlcluster "$(ls /etc/postgresql | sort -V | tail -1)" main start
for _ in $(seq 30); do su postgres -c "pg_isready -q" && break; sleep 1; done
psql_su() { su postgres -c "psql -v ON_ERROR_STOP=1 -qAt $*"; }
if [ -z "$(psql_su "-c \"SELECT 1 FROM pg_roles WHERE rolname='mt2145'\"")" ]; then
  psql_su "-c \"CREATE ROLE mt2145 LOGIN PASSWORD 'mt2145'\""
fi
if [ -z "$(psql_su "-c \"SELECT 1 FROM pg_database WHERE datname='mt2145'\"")" ]; then
  psql_su "-c \"CREATE DATABASE mt2145 OWNER mt2145 ENCODING 'UTF8' TEMPLATE template0\""
  PGPASSWORD=mt2145 psql -h localhost -U mt2145 -d mt2145 -v ON_ERROR_STOP=1 -q -f "$schema"
  PGPASSWORD=mt2145 psql -h localhost -U mt2145 -d mt2145 -v ON_ERROR_STOP=1 -q \
    -c "CREATE VIEW DUAL AS SELECT 'X'::VARCHAR(1) AS DUMMY, LOCALTIMESTAMP AS SYSDATE"
fi
echo "database stand-in ready: localhost:5432/mt2145"
