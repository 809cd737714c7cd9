#!/usr/bin/env bash
# Builds the program and its tests and runs the tests under Mono and Xvfb against the MariaDB stand-in.
set -euo pipefail
cd "$(dirname "$0")/.."
bash stubs/mariadb.sh start
dotnet build tests/SY0761.Tests.vbproj -nologo -v q
cd tests/bin/Debug/net48
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe SY0761.Tests.dll -noappdomain -noshadow "$@"
