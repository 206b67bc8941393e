#!/bin/sh
# Builds and starts the program as its users start it: the registry values the suite would have written, the
# actuator stand-in on the port COM1 of the run folder, and the program (under Xvfb when there is no display).
set -e
top=$(cd "$(dirname "$0")" && pwd)
run="$top/src/bin/Release/net48"
dotnet build "$top/src/RalreRix.vbproj" -c Release -v q -nologo
"$top/stubs/build.sh"
"$top/stubs/registry.sh"
cd "$run"
[ -f actuator.dat ] || cp "$top/stubs/actuator.dat" actuator.dat
socat PTY,link=COM1,raw,echo=0 EXEC:"dotnet $top/stubs/actuator/bin/Release/net10.0/Actuator.dll actuator.dat" &
standin=$!
trap 'kill $standin 2>/dev/null' EXIT
export MONO_IOMAP=all LD_PRELOAD="$top/stubs/ptyfix.so"
if [ -n "$DISPLAY" ]; then mono RalreRix.exe; else xvfb-run -a -s "-screen 0 1280x1024x24" mono RalreRix.exe; fi
