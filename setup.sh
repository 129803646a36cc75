#!/usr/bin/env bash
# Installs the machine packages that the build, the tests and the program need (Debian, as root).
set -e
apt-get update -qq
DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete libgdiplus xvfb xauth \
  libfluidsynth3 timgm6mb-soundfont xdg-utils >/dev/null
