#!/usr/bin/env bash
# Starts the whole web application: builds, starts MariaDB (scripts/db.sh) and creates the database
# from MMDBScript.sql when it is not there (name: $MM_DB_NAME, default lanmetec), then serves the site
# with scripts/site.sh on 127.0.0.1:PORT (argument, default 8080) and prints its address.
# Stop with: scripts/site.sh stop PORT
set -e
cd "$(dirname "$0")/.."
PORT=${1:-8080}
export MM_DB_NAME=${MM_DB_NAME:-lanmetec}
command -v mono >/dev/null || { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete >/dev/null; }
dotnet build Backend.slnx -nologo -v q
DB="mariadb -h127.0.0.1 -P${MM_DB_PORT:-3307} -umm -pmm"
$DB -e "select 1" >/dev/null 2>&1 || scripts/db.sh start
if ! $DB -e "USE \`$MM_DB_NAME\`" 2>/dev/null; then
  scripts/db.sh create "$MM_DB_NAME"
fi
scripts/site.sh start "$PORT"
