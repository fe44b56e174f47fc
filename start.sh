#!/usr/bin/env bash
# Builds Microreader where needed and starts it.
cd "$(dirname "$0")"
. tools/env.sh src/Microreader.vbproj
cd src/bin/Debug/net48 && mono Microreader.exe
