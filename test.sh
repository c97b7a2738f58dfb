#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, and runs all tests (under Xvfb when no display is set).
set -e
cd "$(dirname "$0")"
source stubs/setup.sh
if [ -z "$DISPLAY" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  trap "kill $!" EXIT
  export DISPLAY=:97
  sleep 1
fi
timeout 1500 dotnet test tests/ValsaRa.Tests.vbproj "$@"
