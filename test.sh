#!/usr/bin/env bash
# Builds EmailAutomatico, its tests and the stand-ins, starts what the tests need and runs them.
set -e
cd "$(dirname "$0")"
dotnet build -c Release stubs/SqlServer/SqlServer.vbproj
source services.sh
preparar_banco emailautomatico_teste
XDG_DATA_HOME=$(mktemp -d) dotnet test -c Release tests/EmailAutomatico.Tests
