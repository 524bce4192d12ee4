#!/usr/bin/env bash
# Starts a program of the project:
#   ./start.sh eBook <screen> [arguments]         the eBook screens (part 001)
#   ./start.sh EjecutaReportes <arguments>        the report runner (part 002)
# It builds the solution when it was not built, starts the SQL Server stand-in (stubs/SqlServer) on the
# port of the settings unless it runs already (database run/lorvavex.db, made from db/schema.sql the first
# time), puts the browser and Excel stand-ins (stubs/IExplore, stubs/Excel) on the PATH and runs the
# program under Mono, on a virtual X display when there is no DISPLAY.
set -euo pipefail
cd "$(dirname "$0")"
case "${1:-}" in
  eBook) dir=001_LORVAVEXeBOOK/start/bin/Debug/net48 ;;
  EjecutaReportes) dir=002_EjecutaReportes/src/bin/Debug/net48 ;;
  *) echo "usage: $0 eBook|EjecutaReportes [arguments]" >&2; exit 2 ;;
esac
program=$1; shift
[ -f "$dir/$program.exe" ] && [ -f stubs/Excel/bin/Debug/net48/EXCEL.exe ] || dotnet build LORVAVEX.sln -nologo -v q
stubs/hosts.sh
if ! (exec 3<>/dev/tcp/127.0.0.1/14333) 2>/dev/null; then
  nohup dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServerStandIn.dll --port 14333 --database run/lorvavex.db \
    --schema db/schema.sql >run/sqlserver.log 2>&1 &
  for i in $(seq 1 60); do grep -q listening run/sqlserver.log && break; sleep 0.5; done
fi
export PATH="$PWD/run/hosts:$PATH"
cd "$dir"
if [ -n "${DISPLAY:-}" ]; then exec mono "$program.exe" "$@"; else exec xvfb-run -a mono "$program.exe" "$@"; fi
