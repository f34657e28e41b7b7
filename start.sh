#!/usr/bin/env bash
# Builds NorvoTia and starts it under Mono, on Xvfb when there is no display, with the service
# stand-in (stubs/Tjenester) on 127.0.0.1:$PORT in place of the outside services, and a second run of
# it on 127.0.0.1:$PORT+1 in place of the update server, which is a host of its own.
# Arguments are handed to the program (a .pop project to open, or a folder to save in).
set -eu
cd "$(dirname "$0")"
bash .ci/install
bash .ci/printer
PORT=${PORT:-8765}
dotnet build src -c Release -o out/app -v q -nologo
dotnet build stubs/Tjenester -c Release -o out/tjenester -v q -nologo
app=$PWD/out/app
stub=http://127.0.0.1:$PORT
opdatering=http://127.0.0.1:$((PORT + 1))
sed -i "s#^norvotiasti=.*#norvotiasti=$app#" "$app/norvotia.ini"
for key in datafordeleradresse dawaadresse dataforsyningenadresse ejeroplysningeradresse; do
  sed -i "s@^#\?$key=.*@$key=$stub@" "$app/norvotia.ini"
done
sed -i "s@^#\?opdateringadresse=.*@opdateringadresse=$opdatering@" "$app/norvotia.ini"
# The stand-in's service user (stubs/Tjenester/data/tjenester.xml) and a background-map user.
sed -i "s/^datafordelerbrugernavn=.*/datafordelerbrugernavn=norvotia/; s/^datafordelerpassword=.*/datafordelerpassword=hemmeligt/" "$app/norvotia.ini"
sed -i "s/^kmskortforsyningbrugernavn=.*/kmskortforsyningbrugernavn=norvotia/; s/^kmskortforsyningpassword=.*/kmskortforsyningpassword=hemmeligt/" "$app/norvotia.ini"
sed -i "s#https://api.dataforsyningen.dk#$stub#" "$app/wms.ini"
mono out/tjenester/Tjenester.exe "$PORT" >out/tjenester.log 2>&1 &
stubpid=$!
mono out/tjenester/Tjenester.exe "$((PORT + 1))" >out/opdatering.log 2>&1 &
opdateringpid=$!
trap 'kill $stubpid $opdateringpid' EXIT
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1920x1200x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 1
fi
MONO_IOMAP=all mono "$app/norvotia.exe" "$@"
