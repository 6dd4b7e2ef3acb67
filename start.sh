#!/bin/bash
# Runs the host example on the current display: ./start.sh TASKFILE [Name=Value ...]
set -e
task=$(realpath "$1")
shift
. "$(dirname "$0")/setup.sh"
dotnet build -v q -nologo example/Example.vbproj
mono example/bin/Debug/net48/Example.exe "$task" "$@"
