# Starts what EmailAutomatico needs here, for start.sh and test.sh (sourced, from the checkout's
# root): a display, PostgreSQL with the program's database, and the stand-ins in stubs/ (taskkill
# first on PATH).
# Database, user and password: emailautomatico (the tests use emailautomatico_teste).

if [ -z "${DISPLAY:-}" ]; then
    export DISPLAY=:99
    [ -e /tmp/.X11-unix/X99 ] || { Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 & sleep 2; }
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

pkill -f 'SqlServer.dll' || true
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServer.dll > /tmp/emailautomatico-sqlserver.log 2>&1 &
sleep 1
