#!/bin/bash
# Starts PostgreSQL and creates what is missing: jk_knf (companies list, status log) with the
# company FIRMA in jk_firma for the program; jk_knf_test and jk_firma_test for the tests.
set -e
cd "$(dirname "$0")"
pg_ctlcluster "$(ls /usr/lib/postgresql | sort -n | tail -1)" main start >/dev/null 2>&1 || true
sql() { runuser -u postgres -- env PGOPTIONS='-c client_min_messages=warning' psql -v ON_ERROR_STOP=1 -q "$@"; }
sql -c "ALTER USER postgres PASSWORD 'postgres'"
for test in "" _test; do
    for baza in knf firma; do
        [ -n "$(sql -tAc "SELECT 1 FROM pg_database WHERE datname = 'jk_$baza$test'")" ] || sql -c "CREATE DATABASE jk_$baza$test"
        sql -d "jk_$baza$test" < "$baza.sql"
    done
    sql -d "jk_knf$test" -c "INSERT INTO cdn.bazy VALUES ('FIRMA', 'jk_firma$test') ON CONFLICT DO NOTHING"
done
