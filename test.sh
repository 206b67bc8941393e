#!/bin/sh
# Builds the program, the actuator stand-in and its library, and runs the tests under Xvfb with a window
# manager, so that the program's windows become active as on a desktop.
set -e
top=$(cd "$(dirname "$0")" && pwd)
"$top/stubs/build.sh"
export MONO_IOMAP=all LD_PRELOAD="$top/stubs/ptyfix.so"
xvfb-run -a -s "-screen 0 1600x1200x24" sh -c 'openbox & dotnet test "$@"' sh "$top/tests" "$@"
