#!/bin/bash
# Builds everything, then runs every xunit test assembly under Mono with a display (xvfb-run).
set -e
cd "$(dirname "$0")"
./build.sh
# Mono's file dialogs (.prj files, chart image) refuse every typed name where ~/Desktop is missing.
mkdir -p ~/Desktop
export LANG=ru_RU.UTF-8 MONO_IOMAP=all LD_PRELOAD=$PWD/stubs/pty/libptyshim.so
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
fail=0
log=$(mktemp)
for dll in tests/AppTests/bin/Debug/net48/AppTests.dll tests/MODBUS_config.Tests/bin/Debug/net48/MODBUS_config.Tests.dll; do
	xvfb-run -a mono "$runner" "$dll" -noshadow | tee -a "$log"
	[ "${PIPESTATUS[0]}" = 0 ] || fail=1
done
# the totals of all assemblies on one line
sed -n 's/.* Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$log" |
	awk '{t += $1; f += $2 + $3} END {print t - f " passed, " f " failed"}'
rm -f "$log"
exit $fail
