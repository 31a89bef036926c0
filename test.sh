#!/usr/bin/env bash
# Builds EmailAutomatico, its tests and the stand-ins, starts what the tests need and runs them.
set -e
cd "$(dirname "$0")"
for projeto in stubs/SqlServer stubs/MonoWebKit stubs/FormularioEmail tests/EmailAutomatico.Tests; do
    dotnet build -c Release "$projeto"
done
export CAIXA_SAIDA=$(mktemp)
source services.sh
preparar_banco emailautomatico_teste
XDG_DATA_HOME=$(mktemp -d) http_proxy=$PROXY_FORMULARIO dotnet test -c Release --no-build tests/EmailAutomatico.Tests
