#!/bin/bash
# Starts the program under Mono: builds it (and the stand-in statistics server) when needed, starts
# that server unless something already answers at the setting Server, makes HKCU's Run key that
# Windows always has, and runs the exe with stubs/ first on PATH. Needs an X display (DISPLAY).
cd "$(dirname "$0")" || exit 1
dotnet build src -nologo -v q >/dev/null && dotnet build stubs/StatServer -nologo -v q >/dev/null || exit 1
server=$(sed -n 's/.*key="Server" value="\([^"]*\)".*/\1/p' src/App.config)
if ! curl -s -o /dev/null "${server}version"; then
  mono stubs/StatServer/bin/Debug/net48/StatServer.exe "$server" &
  for _ in $(seq 50); do curl -s -o /dev/null "${server}version" && break; sleep 0.2; done
fi
mkdir -p ~/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run
PATH="$PWD/stubs:$PATH" exec mono src/bin/Debug/net48/App.exe
