#!/bin/bash
# Runs a command with what MinimaxiBis's stand-ins need under Mono: the native kernel32/shell32
# libraries, the Windows zone name under TZDIR, notepad.exe on PATH, and MONO_IOMAP=all so that
# the "\MINIMAXI_BIS.*" paths land in the home folder.
here=$(cd "$(dirname "$0")" && pwd)
export LD_LIBRARY_PATH="$here/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export TZDIR="$here/zoneinfo" MONO_IOMAP=all PATH="$here/bin:$PATH"
exec "$@"
