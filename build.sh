#!/bin/bash
# Builds everything: the native stand-in libraries (gcc) and every .NET project (dotnet, net48).
set -e
cd "$(dirname "$0")"
gcc -shared -fPIC -O2 -o stubs/pty/libptyshim.so stubs/pty/ptyshim.c -ldl
for n in 64 32; do gcc -shared -fPIC -O2 -o stubs/WinIo/libWinIo$n.so stubs/WinIo/winio.c; done
for p in src/App.vbproj src/MODBUS_config/MODBUS_config.csproj stubs/Device/Device.csproj \
	tests/AppTests/AppTests.vbproj tests/MODBUS_config.Tests/MODBUS_config.Tests.csproj; do
	dotnet build -nologo -v q "$p"
done
