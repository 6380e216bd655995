#!/usr/bin/env bash
# Builds and starts the site on a fresh database with tests/data.sql, runs the tests against it,
# then stops what it started. Exits non-zero when a test fails.
set -euo pipefail
cd "$(dirname "$0")"
trap ./stop.sh EXIT
./start.sh tests/data.sql
SITE_URL="http://127.0.0.1:${PORT:-8080}/" dotnet test tests
