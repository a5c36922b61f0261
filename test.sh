#!/usr/bin/env bash
# Installs what is missing (Mono, Xvfb, ImageMagick), builds the program and its stand-ins, and runs the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v import >/dev/null; then
    apt-get update -qq && apt-get install -y -qq mono-complete xvfb imagemagick >/dev/null
fi
# The Visual Basic compiler that Mono's VBCodeProvider calls (stubs/VBCompiler/vbnc hands on to Roslyn's vbc.exe).
dotnet restore -v q stubs/VBCompiler/VBCompiler.proj
VBC="$HOME/.nuget/packages/microsoft.net.compilers.toolset/4.0.1/tasks/net472/vbc.exe"
sed "s#@VBC@#$VBC#" stubs/VBCompiler/vbnc > /usr/local/bin/vbnc && chmod +x /usr/local/bin/vbnc
# The local certificate authority the vendor-services stand-in (stubs/Server) signs its HTTPS answers with.
stubs/Server/setup-ca.sh
# Mono's file dialogs open at the desktop folder; without it a dialog may stop on "does not exist".
mkdir -p "$HOME/Desktop"
export MONO_IOMAP=all
xvfb-run -a dotnet test tests/Zenrerex.Tests/Zenrerex.Tests.vbproj 2>&1 | tee /tmp/zenrerex-test.log
esito=${PIPESTATUS[0]}
# The plain closing line: "N passed, N failed".
grep -E '^(Passed|Failed)!' /tmp/zenrerex-test.log | sed -E 's/.*Failed: *([0-9]+), Passed: *([0-9]+).*/\2 passed, \1 failed/' | tail -1  || true
exit $esito
