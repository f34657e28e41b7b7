#!/usr/bin/env bash
# Builds NorvoTia and starts it under Mono, on Xvfb when there is no display.
# Arguments are handed to the program (a .pop project to open, or a folder to save in).
set -eu
cd "$(dirname "$0")"
bash .ci/install
dotnet build src -c Release -o out/app -v q -nologo
app=$PWD/out/app
sed -i "s#^norvotiasti=.*#norvotiasti=$app#" "$app/norvotia.ini"
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
MONO_IOMAP=all exec mono "$app/norvotia.exe" "$@"
