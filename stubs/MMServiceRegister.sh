#!/usr/bin/env bash
# Stand-in for MMServiceRegister.exe of the install kit: starts the service MMService
# (MM_Service) under mono-service, with the lock file scripts/service.sh stop uses.
ROOT=$(cd "$(dirname "$(readlink -f "$0")")/.." && pwd)
BIN=$ROOT/MM_Service/src/bin/Debug
exec mono-service -l:"$ROOT/.data/MMService.lock" -d:"$BIN" -n:MMService "$BIN/MMService.exe"
