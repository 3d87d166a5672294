#!/usr/bin/env bash
# Starts Pelmemex against the stand-ins: builds it, makes a pty pair with socat (raw, echo off) whose one end is
# linked as COM3 in the program's folder, where it runs, runs it under Mono, and stops socat when the window closes.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/src" -v q -nologo
cd "$root/src/bin/Debug/net48"
socat pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=esc &
socat=$!
trap 'kill $socat' EXIT
while [ ! -e COM3 ]; do sleep 0.1; done
MONO_IOMAP=all mono Pelmemex.exe
