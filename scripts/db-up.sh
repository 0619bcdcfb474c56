#!/bin/bash
# Brings up the local PostgreSQL 15 (stand-in for the host's SQL Server) with the GarlaRen
# schema and sample data. Run as root. "--reset" drops and reloads the database.
# GARLAREN_DBNAME names another database (the program reads the same variable).
set -e
HERE="$(cd "$(dirname "$0")/.." && pwd)"
ROLE=garlaren
DB=${GARLAREN_DBNAME:-garlaren}
if ! pg_lsclusters -h 2>/dev/null | grep -q '^15 \+main '; then
    pg_createcluster 15 main --port 5432
fi
pg_ctlcluster 15 main start >/dev/null 2>&1 || true
for i in $(seq 1 30); do pg_isready -q -h localhost -p 5432 && break; sleep 1; done
psql_su() { su postgres -c "psql -v ON_ERROR_STOP=1 -X -q -p 5432 $*"; }
if [ -z "$(psql_su "-tAc \"select 1 from pg_roles where rolname='$ROLE'\"")" ]; then
    psql_su "-c \"create role $ROLE login password '$ROLE'\""
fi
if [ "$1" = "--reset" ]; then
    psql_su "-c \"drop database if exists $DB with (force)\""
fi
if [ -z "$(psql_su "-tAc \"select 1 from pg_database where datname='$DB'\"")" ]; then
    psql_su "-c \"create database $DB owner $ROLE\""
fi
export PGPASSWORD=$ROLE
q() { psql -X -q -v ON_ERROR_STOP=1 -h localhost -p 5432 -U $ROLE -d $DB "$@"; }
if [ -z "$(q -tAc "select 1 from pg_tables where tablename='t_umw_items'")" ]; then
    q -1 -f "$HERE/src/Database/schema.sql" -f "$HERE/src/Database/sample.sql"
fi
