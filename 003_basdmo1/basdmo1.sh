#!/usr/bin/env bash
# Starts the demo basdmo1 against the device stand-in (stubs/adwin, device 336 in bin/libadwin.conf).
# Form1 loads the process file C:\ADwin\ADbasic\samples_ADwin\BAS_DMO1.t91. Under MONO_IOMAP=all that
# name is the path C:/ADwin/ADbasic/samples_ADwin/BAS_DMO1.t91 below the working folder, so the demo
# runs in bin/basdmo1-drive/, and the compiler stand-in writes BAS_DMO1.T91 there from
# samples/BAS_DMO1.BAS. The program folder is bin/ of this checkout, or the first argument.
set -euo pipefail
repo="$(cd "$(dirname "$0")/.." && pwd)"
bin="$(cd "${1:-$repo/bin}" && pwd)"
bash "$repo/stubs/setup-registry.sh" "$bin"
work="$bin/basdmo1-drive"
mkdir -p "$work/C:/ADwin/ADbasic/samples_ADwin"
mono "$bin/ADbasicCompiler.exe" /M /SG /P9 /PN1 "/A$work/C:/ADwin/ADbasic/samples_ADwin/BAS_DMO1" "$repo/003_basdmo1/samples/BAS_DMO1.BAS"
cd "$work"
MONO_IOMAP=all exec mono "$bin/basdmo1.exe"
