#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs every test against the stand-ins under Xvfb.
set -e
cd "$(dirname "$0")"
./setup.sh
dotnet build -nologo -v q tests >/dev/null || dotnet build -nologo -v q tests
out=tests/bin/Debug/net48
cp stubs/OracleInProcServer/bin/Debug/net48/*.dll $out/
export LANG=ja_JP.UTF-8 MONO_IOMAP=all
cd $out
if [ -n "$DISPLAY" ]; then mono xunit.console.exe VB2008.Tests.dll; else xvfb-run -a mono xunit.console.exe VB2008.Tests.dll; fi
