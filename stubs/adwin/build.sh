#!/usr/bin/env bash
# Builds the device stand-in libadwin.so (stands in for adwin32.dll/adwin64.dll) and puts it,
# its settings file, the boot files and the T12.1's bootloader control process beside the programs:
# OutDir (first argument) or <repo>/bin.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
out="${1:-$here/../../bin}"
mkdir -p "$out"
gcc -shared -fPIC -O2 -Wall -fvisibility=hidden -o "$out/libadwin.so" "$here/adwin.c" -lm -lpthread -ldl
cp "$here/libadwin.conf" "$here"/btl/*.btl "$here/AlreVia-X-Bootloader.TC1D" "$out/"
