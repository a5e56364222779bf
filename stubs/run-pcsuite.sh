#!/bin/sh
# Starts the main program (010, "iPhone PC Suite.exe") against the phone, web and FTP stand-ins.
# Not part of the product. Copies the sample phone (stubs/WindowsMobilePhone/sample) and the web
# stand-in's files (stubs/web) to a scratch folder, serves them on port 8614 (hard-coded hosts
# through http_proxy, the [NetServices] addresses in the program's Settings.ini directly), starts
# the FTP stand-in on port 8621 and runs the program (the Release build, whose crash handlers start
# Feedback.exe) with the phone connected. The program writes Settings.ini with a UTF-8 byte-order
# mark, which the [NetServices] check allows.
# From the repo root, with a display: sh stubs/run-pcsuite.sh
set -e
cd "$(dirname "$0")/.."
repo=$(pwd)
dotnet build -nologo -v q -c Release selmevio.iPhone.PcSuite/selmevioiPhonePcSuite.csproj
dotnet build -nologo -v q stubs/WebServer/WebServer.csproj
dotnet build -nologo -v q stubs/FtpServer/FtpServer.csproj
run=${TMPDIR:-/tmp}/pcsuite
rm -rf "$run"
mkdir -p "$run/ftp"
cp -r stubs/WindowsMobilePhone/sample "$run/phone"
cp -r stubs/web "$run/web"
app=$repo/selmevio.iPhone.PcSuite/bin/Release/net48
ini=$app/Settings.ini
touch "$ini"
grep -q "^\($(printf '\357\273\277')\)\?\[NetServices\]" "$ini" || printf '[NetServices]\r\nBaseUrl=http://127.0.0.1:8614/\r\nFtpServer=127.0.0.1:8621\r\nFtpName=photo\r\nFtpPws=photo\r\n' >> "$ini"
mono stubs/WebServer/bin/Debug/net48/WebServer.exe "$run/web" 8614 &
web=$!
mono stubs/FtpServer/bin/Debug/net48/FtpServer.exe "$run/ftp" 8621 photo photo &
ftp=$!
trap 'kill $web $ftp' EXIT
sleep 1
cd "$app"
PCSUITE_PHONE=$run/phone http_proxy=http://127.0.0.1:8614 PATH="$repo/stubs/notepad:$repo/stubs/expand:$repo/stubs/explorer:$PATH" MONO_IOMAP=all mono "iPhone PC Suite.exe" "$@"
