#!/usr/bin/env bash
# Builds SolriRen and runs its tests under Mono and Xvfb, with the Windows stand-in preloaded and
# DRIVE_C (the folder that stands for C:\) in a new temporary folder.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
dotnet build "$here/tests/SolriRen.Tests.vbproj" >&2
export DRIVE_C="$(mktemp -d)"
trap 'rm -rf "$DRIVE_C"' EXIT
MONO_MWF_SCALING=disable LD_PRELOAD="$here/src/bin/Debug/net48/libwindows.so" \
    xvfb-run -a -s "-screen 0 1280x1024x24 -extension MIT-SHM" dotnet test --no-build "$here/tests/SolriRen.Tests.vbproj" "$@"
