#!/bin/sh
# Installs and starts every stand-in in stubs/ (idempotent).
set -e
cd "$(dirname "$0")"
sh scada-licence/install.sh
sh movicon/install.sh
bash sqlserver/setup.sh
sh devenv/install.sh
