#!/bin/bash
# Creates the role and database ib6201 on the local PostgreSQL and loads the schema with its
# sample masters; an existing database is dropped first.
set -e
cd "$(dirname "$0")"
psql_pg() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -q "$@"; }
psql_pg -c "DROP DATABASE IF EXISTS ib6201 WITH (FORCE)"
psql_pg -tc "SELECT 1 FROM pg_roles WHERE rolname = 'ib6201'" | grep -q 1 ||
  psql_pg -c "CREATE ROLE ib6201 LOGIN PASSWORD 'ib6201'"
psql_pg -c "CREATE DATABASE ib6201 OWNER ib6201 ENCODING 'UTF8' TEMPLATE template0"
PGPASSWORD=ib6201 psql -v ON_ERROR_STOP=1 -q -h localhost -U ib6201 -d ib6201 -f IB6201.sql
