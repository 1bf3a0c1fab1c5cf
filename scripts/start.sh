#!/usr/bin/env bash
# Builds and starts Job Start (on $DISPLAY, or on a virtual display when none is set).
set -e
. "$(dirname "$0")/services.sh"
cd "$top"
dotnet build 003_JobStart/src/JobStart.vbproj
exec mono 003_JobStart/src/bin/Debug/net48/JobStart.exe
