#!/usr/bin/env bash
# Starts the SQL Server stand-in, builds the program and starts it; the first argument is the
# import code.
set -eu
cd "$(dirname "$0")"
stubs/SqlServer/start.sh
dotnet build src/SelviNo.vbproj -c Release -nologo -v q
cd src/bin/Release/net48
MONO_IOMAP=all exec mono SelviNo.exe "$@"
