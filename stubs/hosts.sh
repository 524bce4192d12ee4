#!/usr/bin/env bash
# Writes run/hosts: launchers for the stand-ins of the host programs that the code starts by their bare names
# (IExplore.exe, EXCEL.EXE), which start.sh and test.sh put on the PATH.
set -euo pipefail
cd "$(dirname "$0")/.."
mkdir -p run/hosts
printf '#!/bin/sh\nexec mono "%s" "$@"\n' "$PWD/stubs/IExplore/bin/Debug/net48/IExplore.exe" >run/hosts/IExplore.exe
printf '#!/bin/sh\nexec mono "%s" "$@"\n' "$PWD/stubs/Excel/bin/Debug/net48/EXCEL.exe" >run/hosts/EXCEL.EXE
chmod +x run/hosts/*
