#!/usr/bin/env bash
# Starts DraraTor on this machine, everything on loopback: PostgreSQL, the SQL Server stand-in (1433),
# the outside-services stand-in (8091), the mail stand-in (2525), CUPS with a queue named Impresora,
# fastcgi-mono-server4 (9000) and nginx, which serves src/ on http://127.0.0.1:8080/CyravanLocalWS.asmx.
# Installs what a new machine lacks and builds first. Each pid goes in .run/*.pid; servicio/detiene.sh stops them.
set -euo pipefail
RAIZ=$(cd "$(dirname "$0")/.." && pwd)
RUN=$RAIZ/.run
export LANG=C.UTF-8 LC_ALL=C.UTF-8 MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

"$RAIZ/servicio/detiene.sh" >/dev/null 2>&1 || true
mkdir -p "$RUN/nginx-tmp" "$RUN/correo"/{cur,new,tmp}

espera_puerto() {  # host puerto segundos nombre
    for _ in $(seq 1 $(($3 * 5))); do
        (exec 3<>"/dev/tcp/$1/$2") 2>/dev/null && return 0
        sleep 0.2
    done
    echo "inicia.sh: $4 did not open $1:$2 (see $RUN)" >&2
    return 1
}

# 1. What a new machine lacks
faltan=()
for p in mono-complete mono-fastcgi-server4 nginx cups printer-driver-cups-pdf python3-aiosmtpd postgresql poppler-utils zbar-tools; do
    dpkg -s "$p" >/dev/null 2>&1 || faltan+=("$p")
done
if ((${#faltan[@]})); then
    echo "installing ${faltan[*]}"
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${faltan[@]}" >"$RUN/apt.log" 2>&1
fi

# 2. Build the web service and the stand-ins
dotnet build "$RAIZ/src/DraraTor.vbproj" -nologo -v q -clp:ErrorsOnly
dotnet build "$RAIZ/stubs/SqlServer/SqlServer.vbproj" -nologo -v q -clp:ErrorsOnly -o "$RUN/SqlServer"
dotnet build "$RAIZ/stubs/ServiciosExternos/ServiciosExternos.vbproj" -nologo -v q -clp:ErrorsOnly -o "$RUN/ServiciosExternos"

# 3. PostgreSQL, with a role of the stand-in's own
PGVER=$(ls /etc/postgresql | sort -n | tail -1)
pg_ctlcluster "$PGVER" main start 2>/dev/null || true
espera_puerto 127.0.0.1 5432 30 PostgreSQL
head -1 "/var/run/postgresql/$PGVER-main.pid" > "$RUN/postgresql.pid"
su postgres -c "psql -qtAc \"DO \\\$\\\$BEGIN IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname='drarator') THEN CREATE ROLE drarator LOGIN SUPERUSER PASSWORD 'drarator'; END IF; END\\\$\\\$\"" >/dev/null

# 4. SQL Server stand-in: creates the databases from src/App_Data/*.sql when they don't exist yet
nohup dotnet "$RUN/SqlServer/SqlServer.dll" --puerto 1433 \
    --postgres "Host=127.0.0.1;Port=5432;Username=drarator;Password=drarator;Database=postgres" \
    --base "Cyravan=$RAIZ/src/App_Data/Cyravan.sql" \
    --base "CyravanParametros=$RAIZ/src/App_Data/CyravanParametros.sql" >"$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"
espera_puerto 127.0.0.1 1433 120 "SQL Server stand-in"
# The base URLs that are parameters (471 Zavia, 481 adomicil.io) point at the outside-services stand-in
PGPASSWORD=drarator psql -h 127.0.0.1 -U drarator -d cyravan -qc \
    "UPDATE parametros SET valor = 'http://127.0.0.1:8091/zavia/' WHERE idparametro = 471;
     UPDATE parametros SET valor = 'http://127.0.0.1:8091/adomicilio' WHERE idparametro = 481;" >/dev/null

# 5. Outside services stand-in (Zavia, adomicil.io, MercadoPago, version file)
nohup dotnet "$RUN/ServiciosExternos/ServiciosExternos.dll" 8091 >"$RUN/servicios.log" 2>&1 &
echo $! > "$RUN/servicios.pid"
espera_puerto 127.0.0.1 8091 60 "outside-services stand-in"

# 6. Mail: every message received lands in .run/correo (a maildir)
nohup /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox "$RUN/correo" >"$RUN/correo.log" 2>&1 &
echo $! > "$RUN/correo.pid"
espera_puerto 127.0.0.1 2525 30 "mail stand-in"

# 7. Printers: CUPS with the Impresora queue
"$RAIZ/stubs/impresoras/configura-cups.sh" "$RUN"

# 8. The web service
(cd "$RUN" && exec nohup fastcgi-mono-server4 --applications="/:$RAIZ/src" --socket=tcp:127.0.0.1:9000) >"$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
espera_puerto 127.0.0.1 9000 60 fastcgi-mono-server4
sed -e "s#@RAIZ@#$RAIZ#g" -e "s#@RUN@#$RUN#g" "$RAIZ/servicio/nginx.conf" > "$RUN/nginx.conf"
nginx -p "$RUN/" -e "$RUN/nginx-error.log" -c "$RUN/nginx.conf"
for _ in $(seq 1 150); do
    curl -fso /dev/null "http://127.0.0.1:8080/CyravanLocalWS.asmx?WSDL" && break
    sleep 0.4
done
curl -fso /dev/null "http://127.0.0.1:8080/CyravanLocalWS.asmx?WSDL" || { echo "inicia.sh: the web service does not answer (see $RUN/fastcgi.log)" >&2; exit 1; }
echo "DraraTor is up: http://127.0.0.1:8080/CyravanLocalWS.asmx"
