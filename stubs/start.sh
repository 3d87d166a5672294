#!/usr/bin/env bash
# Starts Pelmemex against the stand-ins: builds it, starts the stand-in for the maker's web server on 127.0.0.1:18080
# serving stubs/, makes a pty pair with socat (raw, echo off) whose one end is linked as COM3 in the program's
# folder, where it runs, starts the stand-in for the ESC's bootloader on the far end (writing its flash image to
# esc-image.bin there), runs the program under Mono with http_proxy pointing at the server, and stops the stand-ins
# and socat when the window closes.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/src" -v q -nologo
dotnet build "$root/stubs/WebServer" -v q -nologo
dotnet build "$root/stubs/Esc" -v q -nologo
mono "$root/stubs/WebServer/bin/Debug/net48/WebServer.exe" 18080 "$root/stubs" &
server=$!
cd "$root/src/bin/Debug/net48"
socat pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=esc &
socat=$!
trap 'kill $server $socat ${esc:-} 2>/dev/null' EXIT
while [ ! -e COM3 ] || [ ! -e esc ]; do sleep 0.1; done
mono "$root/stubs/Esc/bin/Debug/net48/Esc.exe" esc esc-image.bin &
esc=$!
http_proxy=http://127.0.0.1:18080 MONO_IOMAP=all mono Pelmemex.exe
