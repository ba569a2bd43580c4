#!/usr/bin/env bash
# Builds and starts the site (start.sh), empties the tables and loads the tests' data, runs the tests
# over HTTP, then stops what it started. Run as root, on a development database.
set -euo pipefail
cd "$(dirname "$0")"
db_was_running=0
mysqladmin ping --silent >/dev/null 2>&1 && db_was_running=1
trap 'bash stop.sh; [ $db_was_running = 1 ] || service mariadb stop >/dev/null' EXIT
bash start.sh
mysql inventory < tests/testdata.sql
dotnet test tests/PackingSummary.Tests -nologo
