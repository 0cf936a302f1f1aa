#!/usr/bin/env bash
# Starts the program under the current DISPLAY. The SQL Server stand-in is started first when
# nothing listens on 127.0.0.1:1433; its database lives in data/hrbase.db (made from the schema
# script the first time).
set -u
cd "$(dirname "$0")"
conf=${CONFIGURATION:-Debug}
if ! (echo >/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
  mkdir -p data
  nohup dotnet stubs/SqlServerStandIn/bin/$conf/net10.0/SqlServerStandIn.dll --port 1433 --db data/hrbase.db \
    --schema 002_hrbase/db/hrbase.sql >data/standin.log 2>&1 &
  for _ in $(seq 1 60); do (echo >/dev/tcp/127.0.0.1/1433) 2>/dev/null && break; sleep 0.5; done
fi
cd 002_hrbase/src/bin/$conf/net48
MONO_IOMAP=all exec mono hrbase.exe
