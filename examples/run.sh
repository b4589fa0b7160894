#!/bin/bash
# Builds and runs the example under Mono (Boehm collector, see README).
set -eo pipefail
cd "$(dirname "$0")"
dotnet build -nologo -v q Example.vbproj
env -u DISPLAY mono --gc=boehm bin/Debug/net48/Example.exe
