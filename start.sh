#!/usr/bin/env bash
# Builds and starts the program (RalvaTro.exe under Mono), inside Xvfb when there is no display.
# Installs what is missing first.
set -u
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb"
command -v xauth >/dev/null || need="$need xauth"
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi
dotnet build src/RalvaTro/RalvaTro.csproj -nologo -v q -clp:NoSummary || exit 1
export MONO_IOMAP=all
exe=src/RalvaTro/bin/Debug/RalvaTro.exe
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe" "$@"; else exec xvfb-run -a mono "$exe" "$@"; fi
