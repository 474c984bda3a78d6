#!/bin/bash
# Builds the program and runs its tests under Mono and Xvfb, with the stand-ins first on PATH and a
# home folder of their own for the registry and application data they reset.
cd "$(dirname "$0")/.." && mkdir -p tests/bin/home || exit 1
export DOTNET_CLI_HOME="$HOME" NUGET_PACKAGES="${NUGET_PACKAGES:-$HOME/.nuget/packages}" HOME="$PWD/tests/bin/home"
export MONO_IOMAP=all PATH="$PWD/stubs:$PATH"
exec xvfb-run -a dotnet test tests "$@"
