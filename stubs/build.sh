#!/bin/sh
# Builds the actuator stand-in and the library that lets Mono's SerialPort open its pseudo-terminal.
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
dotnet build "$stubs/actuator/Actuator.vbproj" -c Release -v q -nologo
gcc -shared -fPIC -O2 -o "$stubs/ptyfix.so" "$stubs/ptyfix.c" -ldl
