#!/usr/bin/env bash
# Builds and runs the library example against the seeded database and FTP server.
set -e
. "$(dirname "$0")/services.sh"
cd "$top"
dotnet build examples/LibraryExample/LibraryExample.vbproj
mono examples/LibraryExample/bin/Debug/net48/LibraryExample.exe
