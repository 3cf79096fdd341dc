#!/usr/bin/env bash
# Starts the updater against a local stand-in of the update server (python3 -m http.server on 127.0.0.1):
# builds, lays out an install folder in $INSTALL_DIR (default /tmp/connectfea) with the updater in update/
# and the ConnectFEA.exe stand-in above it, makes CFAUpdate.zip from stubs/update/files and serves it.
set -euo pipefail
cd "$(dirname "$0")/.."
inst=${INSTALL_DIR:-/tmp/connectfea} port=${PORT:-8089}
dotnet build src/ConnectFEAUpdate.vbproj
dotnet build stubs/ConnectFEA/ConnectFEA.vbproj
rm -rf "$inst" && mkdir -p "$inst/update/temp" "$inst/server"
cp -r src/bin/Debug/net48/. "$inst/update/"
cp stubs/ConnectFEA/bin/Debug/net48/ConnectFEA.exe "$inst/"
printf 1.0.0 > "$inst/update/cfa.txt"
cp stubs/update/cfaupdate.txt "$inst/server/"
(cd stubs/update/files && python3 -m zipfile -c "$inst/server/CFAUpdate.zip" *)
sed -i "s#https://update-host.example/update/#http://127.0.0.1:$port/#" "$inst/update/ConnectFEAUpdate.exe.config"
python3 -m http.server "$port" --bind 127.0.0.1 --directory "$inst/server" &
trap 'kill $!' EXIT
MONO_IOMAP=all mono "$inst/update/ConnectFEAUpdate.exe"
