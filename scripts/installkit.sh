#!/usr/bin/env bash
# Lays out the install kit where SQLDBInstaller runs it from: Environment.SystemDirectory & "\Lanmetec".
# On Mono SystemDirectory is "" and Process.Start turns \ into /, so that is /Lanmetec. Links the
# stand-ins of stubs/ and the database script there (build the solution first).
set -e
cd "$(dirname "$0")/.."
KIT=/Lanmetec
mkdir -p "$KIT/MMInstallTemp"
ln -sf "$PWD/stubs/osql.sh" "$KIT/MMInstallTemp/osql.exe"
ln -sf "$PWD/SQLDBGenerate/src/MMDBScript.sql" "$KIT/MMInstallTemp/MMDBScript.sql"
ln -sf "$PWD/stubs/UpdateWebConfig/bin/Debug/UpdateWebConfig.exe" "$KIT/MMInstallTemp/UpdateWebConfig.exe"
ln -sf "$PWD/stubs/MMServiceRegister.sh" "$KIT/MMServiceRegister.exe"
