#!/usr/bin/env bash
# Builds EvleLix and starts it on the current display under Mono.
set -u
cd "$(dirname "$0")"
dotnet build src -nologo -v q || exit 1
export MONO_IOMAP=all
exec mono src/bin/Debug/net48/EvleLix.exe
