#!/usr/bin/env bash
# Builds and starts everything with start.sh, runs the tests against the site, then stops what it
# started. Fails when a test fails.
set -euo pipefail
cd "$(dirname "$0")"
trap './stop.sh; service mariadb stop' EXIT
./start.sh
dotnet test tests/ManageMaterialYield.Tests
