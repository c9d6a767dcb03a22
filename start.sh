#!/bin/sh
# Builds PackeSta and starts it under Mono, as README.md tells. With no display set, it first
# starts Xvfb and matchbox-window-manager, which stands in for the phone's full-screen shell.
set -e
cd "$(dirname "$0")"
dotnet build src -nologo -v q
if [ -z "$DISPLAY" ]; then
    export DISPLAY=:7
    Xvfb "$DISPLAY" -screen 0 480x640x24 &
    sleep 1
    matchbox-window-manager -use_titlebar no &
fi
FONTCONFIG_FILE="$PWD/stubs/fonts.conf" MONO_IOMAP=all exec mono src/bin/Debug/net48/PackeSta.exe
