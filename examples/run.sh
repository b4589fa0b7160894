#!/bin/bash
# Builds and runs the example under Mono.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build -nologo -v q Example.vbproj
env -u DISPLAY mono bin/Debug/net48/Example.exe
