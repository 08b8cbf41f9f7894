#!/bin/bash
# Builds the site, serves it on the tests' own rows and runs tests/ against it.
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
. "$ROOT/scripts/site.sh"
site_install
site_build
dotnet build "$ROOT/tests/Tests.vbproj" -nologo -v q
trap site_stop EXIT
rm -rf "$SITE/uploads" "$RUN/results.xml"
mkdir -p "$SITE/uploads"
site_start_db "$SITE/App_Data/schema.sql" "$ROOT/tests/data.sql"
site_start_web
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
set +e
SITE_URL=http://127.0.0.1:8080 SITE_DIR="$SITE" mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    "$ROOT/tests/bin/Tests.dll" -parallel none -xml "$RUN/results.xml"
rc=$?
# The closing line, counted from the runner's report.
[ -f "$RUN/results.xml" ] && python3 -c '
import sys, xml.etree.ElementTree as E
a = E.parse(sys.argv[1]).getroot().findall("assembly")
n = lambda *k: sum(int(x.get(i)) for x in a for i in k)
print("%d passed, %d failed, %d skipped" % (n("passed"), n("failed", "errors"), n("skipped")))' "$RUN/results.xml"
exit $rc
