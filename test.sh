#!/usr/bin/env bash
# Builds every project of the program and runs every test under Mono (in one Xvfb, for the forms).
# Installs what is missing first. Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb"
command -v xauth >/dev/null || need="$need xauth"
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi
# One X server for every test assembly (the forms need one).
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" bash "$0" "$@"; fi
dotnet build RalvaTro.slnx -nologo -v q -clp:NoSummary || { echo "0 passed, 1 failed"; exit 1; }
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all
pass=0; fail=0
for dll in tests/*/bin/Debug/*.Tests.dll; do
  xml=$(mktemp)
  (cd "$(dirname "$dll")" && mono "$runner" "$(basename "$dll")" -noshadow -parallel none -xml "$xml")
  read -r p f < <(python3 -c '
import sys, xml.etree.ElementTree as t
try:
    a = t.parse(sys.argv[1]).getroot().find("assembly")
    print(a.get("passed"), int(a.get("failed")) + int(a.get("errors") or 0))
except Exception:
    print(0, 1)' "$xml")
  rm -f "$xml"
  pass=$((pass + p)); fail=$((fail + f))
done
echo "$pass passed, $fail failed"
[ "$fail" -eq 0 ]
