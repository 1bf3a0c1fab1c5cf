#!/usr/bin/env bash
# Builds every project and runs the tests.
set -e
. "$(dirname "$0")/services.sh"
cd "$top"
dotnet test JobStart.slnx "$@"
