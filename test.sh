#!/bin/bash
# Installs what is missing (Debian's packages), builds everything and runs the tests under Mono and Xvfb, against the MariaDB behind the ADO
# stand-in (started here). The tests run with a home of their own, so that the trial entries that
# Mono keeps in its registry there start new.
set -euo pipefail
cd "$(dirname "$0")"
need=""
for p in mono-complete xvfb xauth mariadb-server xdg-utils fonts-ipafont-gothic libxtst6; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
dotnet build -v q -nologo -clp:ErrorsOnly tests/Tests.vbproj
eval "$(bash stubs/mariadb.sh | tail -n 1)"
export ADODB_STUB_SERVER MONO_IOMAP=all
export HOME="$(mktemp -d)"
cd tests/bin/Debug/net48
set +e
xvfb-run -a -s "-screen 0 1280x900x24" mono xunit.console.exe SqlLoaderPlus.Tests.dll -noshadow -parallel none < /dev/null | tee ../../../../test-output.log
rc=${PIPESTATUS[0]}
set -e
# The closing line in the plain form: "N passed, N failed".
sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/p' ../../../../test-output.log | tail -n 1 | \
    { read -r total errors failed skipped && echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"; }
exit "$rc"
