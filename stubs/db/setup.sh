#!/usr/bin/env bash
# Sets up the replacement database (PostgreSQL 15 on this machine): starts the server, makes the
# role and database, loads schema.sql and seed.sql, and makes the folders that the shipped
# settings name. Safe to run again: the tables are made anew.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)

if ! pg_lsclusters -h | grep -q ' online'; then
    pg_ctlcluster 15 main start
fi
for i in $(seq 1 30); do pg_isready -q -h 127.0.0.1 && break; sleep 1; done

psql_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -qtA $*"; }
[ "$(psql_pg "-c \"SELECT 1 FROM pg_roles WHERE rolname = 'h0591mt'\"")" = 1 ] ||
    psql_pg "-c \"CREATE ROLE h0591mt LOGIN PASSWORD 'h0591mt'\""
[ "$(psql_pg "-c \"SELECT 1 FROM pg_database WHERE datname = 'h0591mt'\"")" = 1 ] ||
    psql_pg "-c \"CREATE DATABASE h0591mt OWNER h0591mt ENCODING 'UTF8' TEMPLATE template0\""

export PGPASSWORD=h0591mt
psql -v ON_ERROR_STOP=1 -q -h 127.0.0.1 -U h0591mt -d h0591mt -f "$here/schema.sql" -f "$here/seed.sql"

mkdir -p /tmp/H0591MT/READ_FILE /tmp/H0591MT/READ_OK_FILE /tmp/H0591MT/READ_NG_FILE \
         /tmp/H0591MT/CSV /tmp/H0591MT/PDF /tmp/H0591MT/LOG
echo "database h0591mt ready"
