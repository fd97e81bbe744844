#!/bin/bash
# Builds everything, then runs every xunit test assembly under Mono with a display (xvfb-run).
set -e
cd "$(dirname "$0")"
./build.sh
export LANG=ru_RU.UTF-8 MONO_IOMAP=all LD_PRELOAD=$PWD/stubs/pty/libptyshim.so
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
fail=0
for dll in tests/AppTests/bin/Debug/net48/AppTests.dll tests/MODBUS_config.Tests/bin/Debug/net48/MODBUS_config.Tests.dll; do
	xvfb-run -a mono "$runner" "$dll" -noshadow || fail=1
done
exit $fail
