#!/usr/bin/env bash
# Starts the program (built by test.sh) under Xvfb.
cd "$(dirname "$0")"
export MONO_IOMAP=all
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono 003_ZMaestroApp/src/bin/Debug/ZMaestroApp.exe "$@"
