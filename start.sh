#!/bin/bash
# Builds the site and serves it on http://127.0.0.1:8080/Admin/ until stopped (Ctrl-C).
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
. "$ROOT/scripts/site.sh"
site_install
site_build
trap site_stop EXIT
trap 'exit 0' INT TERM
site_start_db "$SITE/App_Data/schema.sql" "$ROOT/stubs/sample.sql"
site_start_web
echo "Serving http://127.0.0.1:8080/Admin/Companylist.aspx (Ctrl-C stops)."
wait -n
