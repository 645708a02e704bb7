#!/usr/bin/env bash
# Points the settings that the project's code reads from the (Mono) registry at this checkout:
# the boot-file folder (ADwin\Directory BTL, read by the library and by the IDE's settings), the compiler's include and library folders
# (AlreVia\Directory INCLUDE, LIB) and the compiler program (ADwin "ADbasic"), all in the program
# folder bin/ (or the folder given as first argument), where stubs/adwin/build.sh puts the boot
# files and stubs/compiler puts ADbasicCompiler.exe and ADbasic_C.exe.
# Mono keeps HKEY_LOCAL_MACHINE in /etc/mono/registry, or in $MONO_REGISTRY_PATH when that is set.
set -euo pipefail
repo="$(cd "$(dirname "$0")/.." && pwd)"
bin="$(cd "${1:-$repo/bin}" && pwd)"
tmp="$(mktemp -d)"
trap 'rm -rf "$tmp"' EXIT
cat > "$tmp/setreg.cs" <<'CS'
using Microsoft.Win32;
static class SetReg {
    static void Main(string[] a) {
        const string c = @"HKEY_LOCAL_MACHINE\Software\Pelrolin Meßtechnik GmbH\";
        Registry.SetValue(c + @"ADwin\Directory", "BTL", a[0]);
        Registry.SetValue(c + @"AlreVia\Directory", "INCLUDE", a[0]);
        Registry.SetValue(c + @"AlreVia\Directory", "LIB", a[0]);
        Registry.SetValue(c + "ADwin", "ADbasic", a[0] + "/ADbasicCompiler.exe");
        Registry.SetValue(@"HKEY_LOCAL_MACHINE\Software\GaltaTor GmbH\ADwin\Directory", "BTL", a[0]);
    }
}
CS
mcs -nologo -out:"$tmp/setreg.exe" "$tmp/setreg.cs"
mono "$tmp/setreg.exe" "$bin"
