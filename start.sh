#!/usr/bin/env bash
# Starts the program (built by test.sh) under Xvfb, with the licence server stand-in on this machine.
# ZMAESTRO_UPDATE_REPLY=<reply file> also starts the update server stand-in with that reply.
cd "$(dirname "$0")"
export MONO_IOMAP=all
mono stubs/LicenceServer/bin/Debug/LicenceServer.exe 8571 >/dev/null 2>&1 &
servers=$!
if [ -n "${ZMAESTRO_UPDATE_REPLY:-}" ]; then
  mono stubs/UpdateServer/bin/Debug/UpdateServer.exe "$ZMAESTRO_UPDATE_REPLY" 8572 >/dev/null 2>&1 &
  servers="$servers $!"
fi
xvfb-run -a -s "-screen 0 1280x1024x24" mono ZMaestroApp/src/bin/Debug/ZMaestroApp.exe "$@"
rc=$?
kill $servers 2>/dev/null
exit $rc
