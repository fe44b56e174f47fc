#!/usr/bin/env bash
# Builds Microreader where needed and starts it, with the stand-in reader on COM1.
cd "$(dirname "$0")"
. tools/env.sh src/Microreader.vbproj src/bin/Debug/net48
cd src/bin/Debug/net48 && mono Microreader.exe
