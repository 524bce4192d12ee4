#!/usr/bin/env bash
# Installs what the project needs (Mono, WinForms for Mono, Xvfb), builds the solution and runs all the
# tests against the SQL Server stand-in (stubs/SqlServer) on a virtual X display.
set -euo pipefail
cd "$(dirname "$0")"
packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-system-xml-linq4.0-cil
  libgdiplus xvfb xauth"
if ! dpkg -s $packages >/dev/null 2>&1; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi
dotnet build LORVAVEX.sln -nologo -v q
stubs/hosts.sh
display=:${TEST_DISPLAY:-57}
Xvfb "$display" -screen 0 1280x1024x24 >run/xvfb.log 2>&1 & xvfb=$!
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServerStandIn.dll --port 14333 --database run/test.db \
  --schema db/schema.sql --fresh >run/sqlserver.log 2>&1 & sql=$!
trap 'kill $sql $xvfb 2>/dev/null || true' EXIT
for i in $(seq 1 60); do grep -q listening run/sqlserver.log && break; sleep 0.5; done
PATH="$PWD/run/hosts:$PATH" DISPLAY=$display dotnet test tests/LORVAVEX.Tests/LORVAVEX.Tests.vbproj --no-build -nologo
