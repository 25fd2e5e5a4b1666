#!/usr/bin/env bash
# Builds (if needed) and starts one of the two programs with mono from its output folder:
#   bash stubs/start.sh app   Fever RSS Reader (001_FeverRSSReader)
#   bash stubs/start.sh wa    WindowsApplication (002_WindowsApplication)
set -e
root="$(cd "$(dirname "$0")/.." && pwd)"
case "$1" in
  app) project=001_FeverRSSReader/src/App.vbproj; exe=FeverRSSReader.exe ;;
  wa) project=002_WindowsApplication/src/WindowsApplication.vbproj; exe=WindowsApplication.exe ;;
  *) echo "usage: $0 app|wa" >&2; exit 2 ;;
esac
out="$root/$(dirname "$project")/bin/Debug/net48"
dotnet build "$root/$project" -v q -nologo >/dev/null
export MONO_IOMAP=all AppData="${AppData:-$HOME/.local/share}"
mkdir -p "$AppData"
cd "$out"
exec mono "$exe"
