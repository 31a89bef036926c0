#!/usr/bin/env bash
# Builds EmailAutomatico and starts it in its own working folder, run/, with what it needs:
# a display (Xvfb when none is set) with a tray (trayer), PostgreSQL and the stand-ins in stubs/.
set -e
cd "$(dirname "$0")"
dotnet build -c Release src/EmailAutomatico.vbproj
dotnet build -c Release stubs/SqlServer/SqlServer.vbproj
dotnet build -c Release stubs/Ajudante/Ajudante.vbproj
dotnet build -c Release stubs/MonoWebKit/MonoWebKit.vbproj
dotnet build -c Release stubs/FormularioEmail/FormularioEmail.vbproj
mkdir -p run
CAIXA_SAIDA="$PWD/run/caixa-de-saida.txt"
source services.sh
preparar_banco emailautomatico
pgrep -x trayer >/dev/null || { trayer --edge top --align right --widthtype request --height 24 >/dev/null 2>&1 & }
# The helper programs' stand-ins, in run/'s folders named C:\Taltedex_\exeSatBelsaRia\ and
# C:\Taltedex_\exeImpressaoBelsaRia\. Mono starts a program at C:\... from /..., hence the links.
mkdir -p /Taltedex_
for ajudante in exeSatBelsaRia/SatBelsaRia exeImpressaoBelsaRia/ImpressaoBelsaRia; do
    pasta="run/C:\\Taltedex_\\${ajudante%/*}\\"
    mkdir -p "$pasta"
    [ -e "$pasta/${ajudante#*/}.exe" ] || cp stubs/Ajudante/bin/Release/net48/Ajudante.exe "$pasta/${ajudante#*/}.exe"
    ln -sfn "$PWD/$pasta" "/Taltedex_/${ajudante%/*}"
done
cd run
http_proxy=$PROXY_FORMULARIO exec mono ../src/bin/Release/net48/EmailAutomatico.exe
