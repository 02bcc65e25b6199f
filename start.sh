#!/usr/bin/env bash
# Builds EvleLix and its stand-ins, puts Supremo.exe and Manuale.pdf into the Utility folder beside
# EvleLix.exe, starts the decoder stand-in (its clock off the PC's by the first argument, in
# seconds, 0 by default), then the program on the current display under Mono.
set -u
cd "$(dirname "$0")"
for p in src stubs/Decoder stubs/Supremo; do dotnet build "$p" -nologo -v q || exit 1; done
utility=src/bin/Debug/net48/Utility
mkdir -p "$utility"
cp stubs/Supremo/bin/Debug/net48/Supremo.exe stubs/Manuale.pdf "$utility/"
export MONO_IOMAP=all
mono stubs/Decoder/bin/Debug/net48/Decoder.exe "${1:-0}" &
decoder=$!
trap 'kill $decoder 2>/dev/null' EXIT
mono src/bin/Debug/net48/EvleLix.exe
