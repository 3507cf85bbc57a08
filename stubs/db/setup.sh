#!/usr/bin/env bash
# Sets up the PostgreSQL database that stands in for the host's SQL Server: starts the server if
# needed, creates the database garlaren anew and loads the plug-in's table (src/), the host's
# tables and T-SQL shims and the sample data (stubs/). The connection string in
# stubs/sample/project.xml points at it.
set -euo pipefail
cd "$(dirname "$0")/../.."
pg_isready -q -h localhost || service postgresql start
for _ in $(seq 30); do pg_isready -q -h localhost && break; sleep 1; done
runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 <<'SQL'
DROP DATABASE IF EXISTS garlaren;
DROP ROLE IF EXISTS garlaren;
CREATE ROLE garlaren LOGIN PASSWORD 'garlaren';
CREATE DATABASE garlaren OWNER garlaren;
SQL
cat src/T_EKZ_FENSTERZUSATZ.sql stubs/db/host.sql stubs/sample/data.sql |
  PGPASSWORD=garlaren psql -q -v ON_ERROR_STOP=1 -h localhost -U garlaren garlaren
