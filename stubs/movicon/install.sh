#!/bin/sh
# Builds the SCADA host process stand-in (Movicon) and installs it as /usr/local/bin/movicon.
set -e
cd "$(dirname "$0")"
cc -O2 -o /usr/local/bin/movicon movicon.c
