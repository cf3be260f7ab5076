#!/usr/bin/env bash
# bash run.sh test  : builds everything and runs all tests
# bash run.sh start : starts the statistics API stand-in and the program in a profile of its own
set -euo pipefail
cd "$(dirname "$0")"
gcc -shared -fPIC -O2 -o stubs/libmovefileex.so stubs/movefileex.c
export MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/libmovefileex.so"
pids=()
trap 'kill "${pids[@]}" 2>/dev/null' EXIT
if [ -z "${DISPLAY:-}" ]; then
  n=97
  while [ -e /tmp/.X11-unix/X$n ]; do n=$((n + 1)); done
  Xvfb :$n -screen 0 1280x1024x24 >/dev/null 2>&1 &
  pids+=($!)
  export DISPLAY=:$n
  sleep 1
  openbox >/dev/null 2>&1 &
  pids+=($!)
fi
case "${1:-}" in
test)
  LD_PRELOAD= dotnet build tests/MLBAPITranslator.Tests
  dotnet test tests/MLBAPITranslator.Tests --no-build
  ;;
start)
  LD_PRELOAD= dotnet build src && LD_PRELOAD= dotnet build stubs/StatsApi
  export XDG_DATA_HOME="$PWD/.profile"
  mkdir -p "$XDG_DATA_HOME/ObraVia/tmpStatCrew" "$XDG_DATA_HOME/ObraVia/MLB-API"
  settings="$XDG_DATA_HOME/ObraVia/MLB-API/MLBAPI_Export_Settings.xml"
  [ -f "$settings" ] || printf '<?xml version="1.0" encoding="utf-8"?>\n<clsSettings>\n  <StatsAPI_URL>http://127.0.0.1:8090</StatsAPI_URL>\n</clsSettings>\n' > "$settings"
  mono stubs/StatsApi/bin/Debug/net48/StatsApi.exe "http://*:8090/" &
  pids+=($!)
  sleep 1
  http_proxy=http://127.0.0.1:8090 no_proxy=127.0.0.1,localhost mono src/bin/Debug/net48/MLBAPITranslator.exe
  ;;
*)
  echo "usage: bash run.sh test|start" >&2; exit 2
  ;;
esac
