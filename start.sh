#!/usr/bin/env bash
# Builds EmailAutomatico and starts it in its own working folder, run/, with what it needs:
# a display (Xvfb when none is set) with a tray (trayer), PostgreSQL and the stand-ins in stubs/.
set -e
cd "$(dirname "$0")"
dotnet build -c Release src/EmailAutomatico.vbproj
dotnet build -c Release stubs/SqlServer/SqlServer.vbproj
source services.sh
preparar_banco emailautomatico
pgrep -x trayer >/dev/null || { trayer --edge top --align right --widthtype request --height 24 >/dev/null 2>&1 & }
mkdir -p run
cd run
exec mono ../src/bin/Release/net48/EmailAutomatico.exe
