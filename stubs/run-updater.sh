#!/bin/sh
# Starts the updater (001, AutoUpgrade.exe) against the sample update. Not part of the product.
# Copies the sample installation (stubs/install) and the update server's files (stubs/web) to a
# scratch folder, puts the built updater into the installation, fills the updater's MD5 into the
# update's file list, serves the files with the web stand-in on port 8613 (Settings.ini [Upgrade]
# URL points there) and runs the updater in the installation folder.
# From the repo root, with a display: sh stubs/run-updater.sh [check]
set -e
cd "$(dirname "$0")/.."
dotnet build -nologo -v q valtaTia/valtaTia.vbproj
dotnet build -nologo -v q stubs/WebServer/WebServer.csproj
run=${TMPDIR:-/tmp}/pcsuite-updater
rm -rf "$run"
mkdir -p "$run"
cp -r stubs/install "$run/install"
cp -r stubs/web "$run/web"
cp -r valtaTia/bin/Debug/net48/* "$run/install/"
hash=$(openssl md5 -binary "$run/install/AutoUpgrade.exe" | base64)
sed -i "s|^Hash=\r|Hash=$hash\r|" "$run/web/localhost/update/FileList.list"
mono stubs/WebServer/bin/Debug/net48/WebServer.exe "$run/web" 8613 &
server=$!
trap 'kill $server' EXIT
sleep 1
cd "$run/install"
MONO_IOMAP=all mono AutoUpgrade.exe "$@"
