#!/usr/bin/env bash
# Starts Pelmemex against the stand-ins: builds it, starts the stand-in for the maker's web server on 127.0.0.1:18080
# serving stubs/, makes a pty pair with socat (raw, echo off) whose one end is linked as COM3 in the program's
# folder, where it runs, runs it under Mono with http_proxy pointing at the server, and stops the server and socat
# when the window closes.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/src" -v q -nologo
dotnet build "$root/stubs/WebServer" -v q -nologo
mono "$root/stubs/WebServer/bin/Debug/net48/WebServer.exe" 18080 "$root/stubs" &
server=$!
cd "$root/src/bin/Debug/net48"
socat pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=esc &
socat=$!
trap 'kill $server $socat' EXIT
while [ ! -e COM3 ]; do sleep 0.1; done
http_proxy=http://127.0.0.1:18080 MONO_IOMAP=all mono Pelmemex.exe
