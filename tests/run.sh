#!/usr/bin/env bash
# The test command: installs Mono and Xvfb when they are missing, builds, and runs the tests.
set -e
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
  sudo=$([ "$(id -u)" = 0 ] || echo sudo)
  $sudo apt-get update
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y mono-complete xvfb xauth
fi
dotnet build tests
timeout 600 xvfb-run -a mono tests/bin/Debug/net48/DateReader.Tests.exe
