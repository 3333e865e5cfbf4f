#!/usr/bin/env bash
# Stand-in for osql.exe (SQL Server's command-line query tool) of the install kit: runs the script
# file given with /i against MariaDB with the mariadb client, as the user /U with password /P, on
# server /S ("host" or "host;Port=N"; port otherwise $OSQL_PORT, default 3307), in database /d.
# A Windows path after /i is read the way Mono runs programs: drive letter dropped, \ made /.
port=${OSQL_PORT:-3307}
while [ $# -gt 0 ]; do
  case "$1" in
    /U) user=$2 ;; /P) pass=$2 ;; /S) server=$2 ;; /d) db=$2 ;; /i) file=$2 ;;
  esac
  shift 2
done
case "$server" in *";Port="*) port=${server#*;Port=}; port=${port%%;*} ;; esac
file=${file#?:}
exec mariadb -h"${server%%;*}" -P"$port" -u"$user" -p"$pass" ${db:+"$db"} < "${file//\\//}"
