#!/usr/bin/env bash
# Builds the four parts, the stand-ins and the tests, starts the stand-in SOAP service on
# 127.0.0.1, runs every test under Mono and stops the service.
set -eu
cd "$(dirname "$0")"
dotnet build Prisatec.sln -nologo -v quiet
salida=bin/Debug/net48
mono stubs/ServidorSoap/$salida/ServidorSoap.exe &
servicio=$!
trap 'kill $servicio' EXIT
# My.Settings are read from the calling program's .config: under Mono, the one of the program
# that was started. The runner is copied beside the VB tests, given their App.config, and runs
# them without an AppDomain of their own.
vb=tests/MacTimbrado.Tests/$salida
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/{xunit.console.exe,*.dll} $vb/
cp $vb/MacTimbrado.Tests.dll.config $vb/xunit.console.exe.config
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/8731) 2>/dev/null && break; sleep 0.2; done
mono $vb/xunit.console.exe $vb/MacTimbrado.Tests.dll tests/Conector.Tests/$salida/Conector.Tests.dll -noappdomain
