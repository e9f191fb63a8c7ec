#!/bin/bash
# Builds SqlLoaderPlus, puts the stand-ins of stubs/ beside it, starts the MariaDB behind the
# ADO stand-in and opens the program under Mono (on $DISPLAY, or on a new Xvfb screen).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build -v q -nologo -clp:ErrorsOnly SqlLoaderPlus/SqlLoaderPlus.vbproj
dotnet build -v q -nologo -clp:ErrorsOnly stubs/Stubs.vbproj
RUN=SqlLoaderPlus/bin/Debug/net48
cp stubs/bin/Debug/net48/*.dll "$RUN/"
eval "$(bash stubs/mariadb.sh | tail -n 1)"
export ADODB_STUB_SERVER MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
    mono "$RUN/SqlLoaderPlus.exe" < /dev/null
else
    xvfb-run -a -s "-screen 0 1280x900x24" mono "$RUN/SqlLoaderPlus.exe" < /dev/null
fi
