#!/usr/bin/env bash
# Installs what is missing (Mono, Xvfb, ImageMagick), builds the program and its stand-ins, and runs the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v import >/dev/null; then
    apt-get update -qq && apt-get install -y -qq mono-complete xvfb imagemagick >/dev/null
fi
stubs/Server/setup-ca.sh
export MONO_IOMAP=all
xvfb-run -a dotnet test tests/Zenrerex.Tests/Zenrerex.Tests.vbproj
