#!/bin/bash
# Builds the site, starts the database and the site on http://127.0.0.1:8081/,
# runs the tests against them and stops the site after.
source "$(dirname "$0")/host.sh"
build_site
start_database
stop_site
trap stop_site EXIT
start_site 8081
SITE_URL=http://127.0.0.1:8081/ dotnet test "$ROOT/tests/Tests.vbproj" -nologo
