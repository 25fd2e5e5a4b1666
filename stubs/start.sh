#!/usr/bin/env bash
# Builds (if needed) and starts one of the two programs with mono from its output folder:
#   bash stubs/start.sh app   Fever RSS Reader (001_FeverRSSReader)
#   bash stubs/start.sh wa    WindowsApplication (002_WindowsApplication)
# First it starts the stand-in Fever server (stubs/FeverServer) on 127.0.0.1:$FEVER_PORT (8765)
# if nothing listens there, and points the program's readability parser setting at it.
set -e
root="$(cd "$(dirname "$0")/.." && pwd)"
case "$1" in
  app) project=001_FeverRSSReader/src/App.vbproj; exe=FeverRSSReader.exe ;;
  wa) project=002_WindowsApplication/src/WindowsApplication.vbproj; exe=WindowsApplication.exe ;;
  *) echo "usage: $0 app|wa" >&2; exit 2 ;;
esac
out="$root/$(dirname "$project")/bin/Debug/net48"
port="${FEVER_PORT:-8765}"
dotnet build "$root/$project" -v q -nologo >/dev/null
dotnet build "$root/stubs/FeverServer/FeverServer.vbproj" -v q -nologo >/dev/null
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  nohup mono "$root/stubs/FeverServer/bin/Debug/net48/FeverServer.exe" "$port" >"${TMPDIR:-/tmp}/fever-server-$port.log" 2>&1 &
  sleep 2
fi
sed -i "s|<value>[^<]*/parser</value>|<value>http://127.0.0.1:$port/parser</value>|" "$out/$exe.config"
export MONO_IOMAP=all AppData="${AppData:-$HOME/.local/share}"
mkdir -p "$AppData"
cd "$out"
exec mono "$exe"
