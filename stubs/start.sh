#!/bin/bash
# Starts the program on this machine with the stand-ins: builds it and them, registers the mail
# client stand-in on a home folder (TK_HOME, default ~/TuruKameHome), starts the Google stand-in on
# GOOGLE_PORT (default 8765) seeded from seed.json, points the GoogleServer setting at it, puts
# this folder first on PATH (xdg-open) and runs the program under the current DISPLAY.
set -e
here=$(cd "$(dirname "$0")" && pwd)
for project in TuruKame GoogleServer Browser Reg ../src; do
    dotnet build -nologo -v q "$here/$project" > /dev/null
done
export MONO_IOMAP=all PATH="$here:$PATH"
port=${GOOGLE_PORT:-8765}
mono "$here/TuruKame/bin/Debug/net48/TuruKame.exe" "${TK_HOME:-$HOME/TuruKameHome}"
mono "$here/GoogleServer/bin/Debug/net48/GoogleServer.exe" "$port" "$here/seed.json" &
trap 'kill $! 2> /dev/null' EXIT
mono "$here/Reg/bin/Debug/net48/reg.exe" add 'HKCU\Software\Evdeza\raltelio\Conf' /v GoogleServer /d "http://127.0.0.1:$port"
mono "$here/../src/bin/Debug/net48/raltelio.exe" "$@"
