#!/bin/sh
# Builds the OEEHelper stand-in (always refuses) and installs it as /usr/local/lib/libOEEHelper.so.
set -e
cd "$(dirname "$0")"
cc -shared -fPIC -O2 -o /usr/local/lib/libOEEHelper.so OEEHelper.c
ldconfig
