#!/usr/bin/env bash
# Builds, starts the SQL Server stand-in on stubs/data, runs the example for a borehole ID
# (BH001 when none is given) and stops the stand-in.
set -e
cd "$(dirname "$0")/../.."
dotnet build BoreholeData.sln -v quiet -nologo > /dev/null
mono stubs/SqlServerStub/bin/Debug/net48/SqlServerStub.exe 14330 stubs/data > /dev/null &
stub=$!
trap 'kill $stub' EXIT
for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.2; done
mono examples/LogSheet/bin/Debug/net48/LogSheet.exe "${1:-BH001}"
