#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs every test under Mono in Xvfb
# with a throwaway HOME (My.Settings keeps user.config there). Arguments filter tests by name.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/WelroVik.Tests/WelroVik.Tests.vbproj -nologo -v:q -clp:ErrorsOnly
export HOME="$(mktemp -d)" MONO_IOMAP=all
cd tests/WelroVik.Tests/bin/Debug
xvfb-run -a -s "-screen 0 1280x1024x24" mono WelroVik.Tests.exe "$@"
