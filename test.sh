#!/bin/sh
# Builds the program, the actuator stand-in and its library, and runs the tests under Xvfb.
set -e
top=$(cd "$(dirname "$0")" && pwd)
"$top/stubs/build.sh"
export MONO_IOMAP=all LD_PRELOAD="$top/stubs/ptyfix.so"
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test "$top/tests" "$@"
