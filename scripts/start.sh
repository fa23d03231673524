#!/bin/bash
# Builds the site and serves it on http://127.0.0.1:8080/ until stopped (Ctrl+C).
source "$(dirname "$0")/host.sh"
build_site
start_database
stop_site
trap stop_site EXIT
start_site 8080
echo "Serving http://127.0.0.1:8080/Antenatalcourse.aspx?VisitNo=1&pt_no=P1&DoCode=D1&VisitDate=15/12/2026 (Ctrl+C stops)"
wait
