#!/bin/sh
# Builds the program, the actuator stand-in and its library, and runs the tests under Xvfb with a window
# manager, so that the program's windows become active as on a desktop. The tests write the program's
# registry key; the key found before is put back afterwards.
set -e
top=$(cd "$(dirname "$0")" && pwd)
"$top/stubs/build.sh"
key="$HOME/.mono/registry/CurrentUser/software/cyvator gmbh/pscs/3.x"
saved=$(mktemp -d)
[ -d "$key" ] && cp -r "$key" "$saved/key"
trap 'rm -rf "$key"; [ -d "$saved/key" ] && cp -r "$saved/key" "$key"; rm -rf "$saved"' EXIT
export MONO_IOMAP=all LD_PRELOAD="$top/stubs/ptyfix.so"
# Each test is listed as it ends. A dialog that no test answers would wait forever; the run is stopped after
# 20 minutes (it takes about one).
xvfb-run -a -s "-screen 0 1600x1200x24" sh -c 'openbox & dotnet test --logger "console;verbosity=normal" "$@" -- RunConfiguration.TestSessionTimeout=1200000' sh "$top/tests" "$@"
