#!/usr/bin/env bash
# Builds if needed and starts the program with its stand-ins; scripts/stop.sh stops them all.
#   SQL Server stand-in   127.0.0.1:14330  (data in .run/data.db)
#   licence service stand-in http://127.0.0.1:18081/, SMS gateway stand-in http://127.0.0.1:18082/,
#   SMTP stand-in 127.0.0.1:12525 (messages they receive: .run/records/mail, .run/records/sms)
#   fastcgi-mono-server4  127.0.0.1:19000  serving 002_ZaltaZa/src
#   nginx                 http://127.0.0.1:18080/
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/.run
app=$top/002_ZaltaZa/src
mkdir -p "$run"
export MONO_IOMAP=all
# Mono's settings.map section mapper breaks reading applicationSettings (NotImplementedException
# in SettingValueElement.GetHashCode), which leaves Properties.Settings at its defaults.
export MONO_ASPNET_INHIBIT_SETTINGSMAP=1
bash "$top/scripts/stop.sh" >/dev/null 2>&1 || true

if [ ! -f "$app/bin/ZaltaZa.dll" ] || [ -n "${BUILD:-}" ]; then
  dotnet build "$top/ZaltaZa.sln" -nologo -v q
fi
dotnet build "$top/stubs/SqlServer/SqlServer.csproj" -nologo -v q -o "$run/sqlserver" >/dev/null
dotnet build "$top/stubs/Services/Services.csproj" -nologo -v q -o "$run/services" >/dev/null

start() { # name, command...
  local name=$1; shift
  nohup "$@" > "$run/$name.log" 2>&1 &
  echo $! > "$run/$name.pid"
}
start sqlserver dotnet "$run/sqlserver/SqlServer.dll" 14330 "$run/data.db" "$top/stubs/SqlServer"
start services dotnet "$run/services/Services.dll" 18081 18082 12525 "$run/records"
for port in 14330 18081 18082 12525; do
  for i in $(seq 1 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
done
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
