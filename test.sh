#!/bin/bash
# Builds both programs, the stand-ins and the tests, then runs all tests. Needs a display (DISPLAY, e.g. Xvfb).
set -e
cd "$(dirname "$0")"
dotnet build SerPH1202HLSeries.Tests
dotnet build LD_CALIB.Tests
OUT="$PWD/Ser_PH1202HLSeries/bin/Debug"
# LD_CALIB started by the tool from a backslash path misses its .exe.config dllmap, so Kernel32's stand-in is preloaded too.
export MONO_IOMAP=all LD_PRELOAD="$OUT/ptyshim.so $OUT/libkernel32.so"
dotnet test --no-build SerPH1202HLSeries.Tests
dotnet test --no-build LD_CALIB.Tests
