#!/usr/bin/env bash
# The service under Mono: scripts/service.sh start [DBNAME] | stop
# start writes the service's settings (HKLM\SOFTWARE\ValriVan\Lanmetec) into Mono's file registry
# in .data/registry (MONO_REGISTRY_PATH) and starts MM_Service with mono-service, its event log
# kept in .data/eventlog (MONO_EVENTLOG_TYPE); stop ends it.
# SLEEP_TIME (seconds between runs, default 1800) and MM_DB_PORT (default 3307) may be set.
set -e
cd "$(dirname "$0")/.."
ROOT=$PWD
export MONO_REGISTRY_PATH=$ROOT/.data/registry
LOCK=$ROOT/.data/MMService.lock
case "$1" in
start)
  KEY=$MONO_REGISTRY_PATH/LocalMachine/software/valrivan/lanmetec
  mkdir -p "$KEY"
  {
    echo "<values>"
    for v in "DB_PROVIDER=Oracle" "DB_SERVER=127.0.0.1;Port=${MM_DB_PORT:-3307}" "DB_DATABASE=${2:-lanmetec}" \
             "DB_USERNAME=mm" "DB_PASSWORD=mm" "SLEEP_TIME=${SLEEP_TIME:-1800}"; do
      echo "<value name=\"${v%%=*}\" type=\"string\">${v#*=}</value>"
    done
    echo "</values>"
  } > "$KEY/values.xml"
  export MONO_EVENTLOG_TYPE=local:$ROOT/.data/eventlog
  mono-service -l:"$LOCK" -d:"$ROOT/MM_Service/src/bin/Debug" -n:MMService "$ROOT/MM_Service/src/bin/Debug/MMService.exe"
  ;;
stop)
  PID=$(cat "$LOCK" 2>/dev/null) || exit 0
  kill "$PID" 2>/dev/null && while kill -0 "$PID" 2>/dev/null; do sleep 0.2; done
  rm -f "$LOCK"
  ;;
*) echo "usage: $0 start [DBNAME] | stop"; exit 1 ;;
esac
