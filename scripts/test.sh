#!/usr/bin/env bash
# Builds every project and runs the tests, on a database loaded afresh from the seed.
set -e
fresh_db=1
. "$(dirname "$0")/services.sh"
cd "$top"
dotnet test JobStart.slnx "$@"
