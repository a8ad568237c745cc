#!/bin/bash
# Starts Javelin under Mono on the current display, with the stand-ins from stubs/: builds if
# needed, registers the UpdateAgent stand-in, starts the transcription cluster and server stand-in
# on localhost:8642 (the port program.ini names) and makes the handler's folders beside Javelin.exe.
set -e
cd "$(dirname "$0")"
dotnet build Javelin.slnx -nologo -v q
mono stubs/UpdateAgent/bin/Debug/net48/UpdateAgent.exe
mono stubs/TransServer/bin/Debug/net48/TransServer.exe 8642 &
trap "kill $! 2>/dev/null" EXIT
until (echo > /dev/tcp/localhost/8642) 2>/dev/null; do sleep 0.2; done
cd 002_Javelin/src/bin/Debug/net48
mkdir -p work archive C:/data/development/adt
cp testadt.txt C:/data/development/adt/testadt.txt
MONO_IOMAP=all mono Javelin.exe
