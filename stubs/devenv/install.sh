#!/bin/sh
# Stand-in for installing Visual Studio's report tools (devenv.exe) for the OEE wizard's report
# deploy (idempotent): installs devenv.py as $PREFIX/devenv.exe, makes the publish folder, and
# registers HKLM\SOFTWARE\Microsoft\VisualStudio\{9.0,10.0}\InstallDir = "$PREFIX/" in Mono's
# registry store (9.0 is the key the wizard reads for SQL Server 2008, 10.0 for 2012 and 2014).
set -e
cd "$(dirname "$0")"
PREFIX=${DEVENV_PREFIX:-/usr/local/lib/oee-devenv}
REPORTS_ROOT=${OEE_REPORTS_ROOT:-/var/lib/oee-reports}

mkdir -p "$PREFIX"
install -m 0755 devenv.py "$PREFIX/devenv.exe"
mkdir -p "$REPORTS_ROOT"
chmod 1777 "$REPORTS_ROOT"

tmp=$(mktemp -d)
trap 'rm -rf "$tmp"' EXIT
mcs -nologo -out:"$tmp/register.exe" register.cs
mono "$tmp/register.exe" "$PREFIX/" 9.0 10.0
