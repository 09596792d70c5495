#!/usr/bin/env bash
# Builds MlsExport and runs its tests on a clean clone: installs what they need from Debian,
# lays the stand-in of the host program's data folder and runs the tests on an X display.
set -euo pipefail
cd "$(dirname "$0")"
packages="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-sqlite4.0-cil xvfb fonts-open-sans sqlite3"
dpkg -s $packages >/dev/null 2>&1 || { apt-get update -q && apt-get install -y -q $packages; }
bash stubs/host/lay.sh
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1024x768x24 & xvfb=$!
  trap 'kill $xvfb' EXIT
  export DISPLAY=:99
  sleep 2
fi
dotnet test tests/MlsExport.Tests.vbproj
