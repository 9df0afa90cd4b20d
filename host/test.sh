#!/bin/bash
# Builds everything and runs all the tests. The page tests drive the site served on loopback
# (ports 8095 and 9095) from a copy of src/ with a fresh database: the schema plus tests/data.sql.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
cd "$ROOT"
dotnet build tests/Tests.vbproj -nologo -v q
dotnet build stubs/Stubs.vbproj -nologo -v q
export RUN=$ROOT/run/test
bash host/stop.sh
rm -rf "$RUN"
mkdir -p "$RUN/site/App_Data"
for f in bin web.config css img Scripts; do
    if [ -e "src/$f" ]; then cp -r "src/$f" "$RUN/site/"; fi
done
cat src/App_Data/schema.sql tests/data.sql | sqlite3 "$RUN/site/App_Data/cas.db"
SITE=$RUN/site PORT=8095 FCGI_PORT=9095 NO_BUILD=1 bash host/start.sh
trap 'bash host/stop.sh' EXIT
PKG=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')
set +e
SITE_URL=http://127.0.0.1:8095 SITE_DB=$RUN/site/App_Data/cas.db \
    mono "$PKG/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/bin/Debug/Tests.dll \
    -noshadow -xml "$RUN/results.xml"
code=$?
set -e
total=$(grep -o 'total="[0-9]*"' "$RUN/results.xml" 2>/dev/null | head -1 | grep -o '[0-9]*')
failed=$(grep -o 'failed="[0-9]*"' "$RUN/results.xml" 2>/dev/null | head -1 | grep -o '[0-9]*')
echo "$((${total:-0} - ${failed:-0})) passed, ${failed:-0} failed"
exit $code
