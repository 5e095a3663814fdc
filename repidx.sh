#!/usr/bin/env bash
# Starts RepIDX as the time-and-attendance system does, with its arguments (for example: 1 CONFIG),
# from its folder src/bin/Debug, in pt-BR, under Xvfb where there is no display.
# Build it first with: bash tests/run.sh
cd "$(dirname "$0")/src/bin/Debug" || exit 1
export LANG=pt_BR.UTF-8 MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono RepIDX.exe "$@"; fi
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono RepIDX.exe "$@"
