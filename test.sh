#!/bin/bash
# Builds the library, its stand-ins, the example and the tests, then runs every test under Mono
# and Xvfb (the dialogs need a display). Usage: bash test.sh
set -e
cd "$(dirname "$0")"
dotnet build example/Example.vbproj -o out/example -nologo -v q
dotnet build tests/ValneRio.Library.Tests.vbproj -o out/tests -nologo -v q
export MONO_IOMAP=all
# Mono keeps the event log in files under this folder.
export MONO_EVENTLOG_TYPE="local:$PWD/out/eventlog"
xvfb-run -a mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" out/tests/ValneRio.Library.Tests.dll -noshadow "$@"
