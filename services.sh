# Starts what EmailAutomatico needs here, for start.sh and test.sh (sourced, from the checkout's
# root): a display, PostgreSQL with the program's database, and the stand-ins in stubs/ (taskkill
# first on PATH).
# Database, user and password: emailautomatico (the tests use emailautomatico_teste). The caller
# sets CAIXA_SAIDA, the outbox file.

if [ -z "${DISPLAY:-}" ]; then
    export DISPLAY=:99
    # A socket or lock left by a server that no longer runs does not count; wait until it is ready.
    if ! pgrep -f '^Xvfb :99 ' >/dev/null; then
        pronto=$(mktemp)
        Xvfb :99 -screen 0 1024x768x24 -displayfd 3 3>"$pronto" >/tmp/emailautomatico-xvfb.log 2>&1 &
        for _ in $(seq 100); do [ -s "$pronto" ] && break; sleep 0.2; done
    fi
fi

pg_lsclusters -h | grep -q online || pg_ctlcluster "$(pg_lsclusters -h | awk '{print $1; exit}')" main start
preparar_banco() {
    if ! runuser -u postgres -- psql -tAc "SELECT 1 FROM pg_database WHERE datname = '$1'" | grep -q 1; then
        runuser -u postgres -- psql -q -c "CREATE USER $1 PASSWORD '$1'" -c "CREATE DATABASE $1 OWNER $1"
        runuser -u postgres -- psql -q -d "$1" -v ON_ERROR_STOP=1 -f stubs/SqlServer/setup.sql
        PGPASSWORD="$1" psql -q -h 127.0.0.1 -U "$1" -d "$1" -v ON_ERROR_STOP=1 -f src/Banco/schema.sql
    fi
}

export PATH="$PWD/stubs/taskkill:$PATH"
# The browser engine's stand-in for Mono's WebBrowser; the program reaches the mail form's
# stand-in as its proxy (http_proxy, set for the program alone), which delivers to $CAIXA_SAIDA.
export MONO_BROWSER_ENGINE=webkit MONO_PATH="$PWD/stubs/MonoWebKit/bin/Release/net48"
PROXY_FORMULARIO=http://127.0.0.1:8080

pkill -f 'SqlServer.dll|FormularioEmail.dll' || true
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServer.dll > /tmp/emailautomatico-sqlserver.log 2>&1 &
dotnet stubs/FormularioEmail/bin/Release/net10.0/FormularioEmail.dll "$CAIXA_SAIDA" > /tmp/emailautomatico-formulario.log 2>&1 &
for _ in $(seq 100); do
    { : < /dev/tcp/127.0.0.1/1433 && : < /dev/tcp/127.0.0.1/8080; } 2>/dev/null && break
    sleep 0.2
done
