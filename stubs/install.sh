#!/bin/sh
# Installs and starts every stand-in in stubs/ (idempotent).
set -e
cd "$(dirname "$0")"
sh scada-licence/install.sh
sh movicon/install.sh
if [ -f sqlserver/setup.sh ]; then bash sqlserver/setup.sh; fi
sh devenv/install.sh
