#!/bin/sh
# Starts 001_UpDateWebConfig: sets HKLM\Software\BraveTra Inc.\BraveTra Download\Path in Mono's
# registry (MONO_REGISTRY_PATH if set, else /etc/mono/registry) to the site root, then shows the form.
# SITE overrides the site root (a folder ending in /).
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
SITE=${SITE:-$ROOT/004_DalmeNex/src/}
EXE=$ROOT/001_UpDateWebConfig/src/bin/Debug/net48/UpDateWebConfig.exe
[ -f "$EXE" ] || dotnet build -nologo -v q "$ROOT/001_UpDateWebConfig/src/UpDateWebConfig.vbproj"
csharp -e "var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"Software\\BraveTra Inc.\\BraveTra Download\"); k.SetValue(\"Path\", @\"$SITE\"); k.Close();"
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then exec xvfb-run -a mono "$EXE"; else exec mono "$EXE"; fi
