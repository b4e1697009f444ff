#!/bin/bash
# Builds the site, then starts PostgreSQL, fastcgi-mono-server4 and nginx on 127.0.0.1.
set -e
cd "$(dirname "$0")"
ROOT=$PWD PORT=${PORT:-8080} FCGI=${FCGI:-9000} TMP=/tmp/his-site
dotnet build src/App.vbproj -nologo -v q
service postgresql start
psql_as() { su postgres -c "psql -qAt $*"; }
[ "$(psql_as "-c \"SELECT 1 FROM pg_roles WHERE rolname = 'his'\"")" = 1 ] || psql_as "-c \"CREATE ROLE his LOGIN PASSWORD 'his'\""
[ "$(psql_as "-c \"SELECT 1 FROM pg_database WHERE datname = 'his'\"")" = 1 ] || psql_as "-c \"CREATE DATABASE his OWNER his\""
PGPASSWORD=his PGOPTIONS=--client-min-messages=warning psql -q -h 127.0.0.1 -U his his -f src/App_Data/schema.sql
[ -f $TMP/nginx.pid ] && nginx -c $TMP/nginx.conf -s stop 2>/dev/null || true
pkill -f fastcgi-mono-server4 || true
mkdir -p $TMP
sed "s|@PORT@|$PORT|;s|@ROOT@|$ROOT/src|;s|@TMP@|$TMP|;s|@FCGI@|$FCGI|" stubs/nginx.conf > $TMP/nginx.conf
MONO_IOMAP=all PATH=$ROOT/stubs:$PATH nohup fastcgi-mono-server4 /applications=/:$ROOT/src/ /socket=tcp:127.0.0.1:$FCGI > $TMP/fastcgi.log 2>&1 &
nginx -c $TMP/nginx.conf
URL=http://127.0.0.1:$PORT/OP/ServiceNumberWiseSearch.aspx
for i in $(seq 120); do curl -sf -o /dev/null $URL && break; sleep 1; done
echo "$URL"
