#!/bin/bash
# Builds both programs, the stand-ins and the tests, then runs all tests. Needs a display (DISPLAY, e.g. Xvfb).
set -e
cd "$(dirname "$0")"
dotnet build 001_SerPH1202HLSeries/SerPH1202HLSeries.Tests
dotnet build 002_LDCALIB/LD_CALIB.Tests
OUT="$PWD/001_SerPH1202HLSeries/src/bin/Debug"
# LD_CALIB started by the tool from a backslash path misses its .exe.config dllmap, so Kernel32's stand-in is preloaded too.
export MONO_IOMAP=all LD_PRELOAD="$OUT/ptyshim.so $OUT/libkernel32.so"
dotnet test --no-build 001_SerPH1202HLSeries/SerPH1202HLSeries.Tests
dotnet test --no-build 002_LDCALIB/LD_CALIB.Tests
