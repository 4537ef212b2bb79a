#!/usr/bin/env bash
# Builds the library and its tests, starts an X display (Xvfb) for the dialogs and the example site
# with the test site at /t/ for the pages, runs every test under Mono, and fails when one fails.
set -euo pipefail
cd "$(dirname "$0")"
port=${PORT:-18080}
run=$(mktemp -d)
dotnet build tests/BravoFen.Tests.vbproj -nologo -v q
mkdir -p tests/site/bin
cp src/bin/Debug/net48/*.dll tests/site/bin/

Xvfb -displayfd 3 -screen 0 1280x1024x24 3>"$run/display" 2>/dev/null &
xvfb=$!
PORT=$port example/start.sh "/t/:$PWD/tests/site/" >"$run/site.log" 2>&1 &
site=$!
trap 'kill $site $xvfb 2>/dev/null || true; wait $site 2>/dev/null || true; rm -rf "$run"' EXIT
for _ in $(seq 300); do
    [ -s "$run/display" ] && curl -sf -o /dev/null "http://127.0.0.1:$port/t/Advanced.aspx" && break
    sleep 1
done
curl -sf -o /dev/null "http://127.0.0.1:$port/t/Advanced.aspx" || { cat "$run/site.log"; exit 1; }

runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
status=0
DISPLAY=:$(cat "$run/display") BRAVOFEN_URL=http://127.0.0.1:$port \
    mono "$runner" tests/bin/Debug/net48/BravoFen.Tests.dll -noshadow | tee "$run/out" || status=$?
# The runner's summary as the plain closing line.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$run/out" |
    { read -r total errors failed skipped; echo "Tests: $((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"; }
exit $status
