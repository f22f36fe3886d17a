#!/bin/bash
# Builds the page, lays the stand-in database when it is missing and serves
# http://127.0.0.1:8080/default.aspx until stopped.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj
mkdir -p src/App_Data
[ -f src/App_Data/keepalive.db ] || sqlite3 src/App_Data/keepalive.db < stubs/SystemSettings.sql
fastcgi-mono-server4 --applications=/:src --socket=tcp:127.0.0.1:9000 &
mono_pid=$!
nginx -p "$PWD/" -c nginx.conf &
nginx_pid=$!
trap 'kill $nginx_pid $mono_pid' EXIT
trap exit INT TERM
wait
