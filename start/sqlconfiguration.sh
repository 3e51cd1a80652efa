#!/bin/sh
# Starts 002_SQLConfiguration: starts the database stand-ins, puts the SQLCMD stand-in on PATH, sets
# HKLM\Software\BraveTra Inc.\BraveTra Download\Path in Mono's registry (MONO_REGISTRY_PATH if set,
# else /etc/mono/registry) to the site root, then runs the form, which runs SQLCMD on the site's
# App_Data\BraveTraDataBaseScript.sql for the instance in UpdateConfig.txt (written by 001).
# SITE overrides the site root (a folder ending in /).
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
SITE=${SITE:-$ROOT/004_DalmeNex/src/}
EXE=$ROOT/002_SQLConfiguration/src/bin/Debug/net48/SQLConfiguration.exe
[ -f "$EXE" ] || dotnet build -nologo -v q "$ROOT/002_SQLConfiguration/src/SQLConfiguration.vbproj"
SERVICES_NO_DB=1 "$ROOT/start/services.sh"
export PATH="$ROOT/stubs/SQLCMD:$PATH"
csharp -e "var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"Software\\BraveTra Inc.\\BraveTra Download\"); k.SetValue(\"Path\", @\"$SITE\"); k.Close();"
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then exec xvfb-run -a mono "$EXE"; else exec mono "$EXE"; fi
