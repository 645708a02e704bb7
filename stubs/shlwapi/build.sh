#!/usr/bin/env bash
# Builds the shlwapi.dll stand-in libshlwapi.so and puts it beside the programs: OutDir (first argument) or <repo>/bin.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
out="${1:-$here/../../bin}"
mkdir -p "$out"
gcc -shared -fPIC -O2 -Wall -fvisibility=hidden -o "$out/libshlwapi.so" "$here/shlwapi.c"
