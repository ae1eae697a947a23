#!/bin/bash
# Builds both programs, the stand-ins and the tests, then runs all tests. Needs a display (DISPLAY, e.g. Xvfb).
set -e
cd "$(dirname "$0")"
dotnet build 001_SerPH1202HLSeries/SerPH1202HLSeries.Tests
dotnet build 002_LDCALIB/LD_CALIB.Tests
export MONO_IOMAP=all LD_PRELOAD="$PWD/001_SerPH1202HLSeries/src/bin/Debug/ptyshim.so"
dotnet test --no-build 001_SerPH1202HLSeries/SerPH1202HLSeries.Tests
dotnet test --no-build 002_LDCALIB/LD_CALIB.Tests
