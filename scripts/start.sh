#!/usr/bin/env bash
# Builds if needed and starts the program with its stand-ins; scripts/stop.sh stops them all.
#   SQL Server stand-in   127.0.0.1:14330  (data in .run/data.db)
#   fastcgi-mono-server4  127.0.0.1:19000  serving 002_ZaltaZa/src
#   nginx                 http://127.0.0.1:18080/
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/.run
app=$top/002_ZaltaZa/src
mkdir -p "$run"
export MONO_IOMAP=all
bash "$top/scripts/stop.sh" >/dev/null 2>&1 || true

if [ ! -f "$app/bin/ZaltaZa.dll" ] || [ -n "${BUILD:-}" ]; then
  dotnet build "$top/ZaltaZa.sln" -nologo -v q
fi
dotnet build "$top/stubs/SqlServer/SqlServer.csproj" -nologo -v q -o "$run/sqlserver" >/dev/null

start() { # name, command...
  local name=$1; shift
  nohup "$@" > "$run/$name.log" 2>&1 &
  echo $! > "$run/$name.pid"
}
start sqlserver dotnet "$run/sqlserver/SqlServer.dll" 14330 "$run/data.db" "$top/stubs/SqlServer"
start fastcgi fastcgi-mono-server4 /applications=/:"$app"/ /socket=tcp:127.0.0.1:19000 /printlog=false
sed -e "s|@RUN@|$run|g" -e "s|@APP@|$app|g" -e "s|@HTTP_PORT@|18080|g" -e "s|@FASTCGI_PORT@|19000|g" \
  "$top/scripts/nginx.conf" > "$run/nginx.conf"
nginx -p "$run" -c "$run/nginx.conf" -e "$run/nginx-error.log"

for i in $(seq 1 60); do
  if curl -sf -o /dev/null -m 60 http://127.0.0.1:18080/BudgetServices.svc/getVersion; then break; fi
  sleep 1
done
curl -sf -m 60 http://127.0.0.1:18080/BudgetServices.svc/getVersion >/dev/null || { echo "the program did not start; see $run/*.log"; exit 1; }
echo "started: http://127.0.0.1:18080/ (stop with scripts/stop.sh)"
