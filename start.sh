#!/usr/bin/env bash
# Starts the gauge stand-in on ./COM3 in the program's folder, then the program.
# Extra arguments go to the stand-in (see stubs/Gauge/Gauge.vb), for example --unit kgf.
set -e
cd "$(dirname "$0")"
source stubs/setup.sh
dotnet build src/ValsaRa.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build stubs/Gauge/Gauge.vbproj -nologo -v q -clp:ErrorsOnly
cd src/bin/Debug/net48
# A number written to the print-key pipe presses the gauge's Print key with that reading.
[ -p print-key ] || mkfifo print-key
mono ../../../../stubs/Gauge/bin/Debug/net48/Gauge.exe --port COM3 --tests 150,-80 --memory "T 12.5,C 8.25,T 11.75" "$@" <> print-key &
gauge=$!
trap 'kill $gauge' EXIT
sleep 1
mono ValsaRa.exe
