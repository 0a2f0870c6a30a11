#!/usr/bin/env bash
# Stops what scripts/start.sh started.
run=$(cd "$(dirname "$0")/.." && pwd)/.run
[ -f "$run/nginx.pid" ] && nginx -p "$run" -c "$run/nginx.conf" -e "$run/nginx-error.log" -s stop 2>/dev/null
for f in "$run"/*.pid; do
  [ -f "$f" ] || continue
  kill "$(cat "$f")" 2>/dev/null
  rm -f "$f"
done
exit 0
