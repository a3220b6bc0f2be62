#!/usr/bin/env bash
# Starts SolriRen under Mono: builds it when needed, puts the shipped install root in place under
# $DRIVE_C (the folder that stands for C:\), links COM1 to the display stand-in through a socat
# pty pair, runs the program in the install root, and stops socat and the display when it ends.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
export DRIVE_C="${DRIVE_C:-$HOME/.solriren/C}"
bin="$here/src/bin/Debug/net48"
lcd="$here/stubs/Afficheur/bin/Debug/net48/Afficheur.exe"
[ -f "$bin/SolriRen.exe" ] || dotnet build "$here/src/SolriRen.vbproj" >&2
[ -f "$lcd" ] || dotnet build "$here/stubs/Afficheur/Afficheur.vbproj" >&2
root="$DRIVE_C/Program Files/MELBENOR/SolriRen"
if [ ! -d "$root" ]; then
    mkdir -p "$(dirname "$root")"
    cp -r "$here/install" "$root"
fi
cd "$root"
rm -f COM1 LCD
socat pty,raw,echo=0,link=COM1 pty,raw,echo=0,link=LCD &
pids=$!
trap 'kill $pids 2>/dev/null' EXIT
while [ ! -e LCD ]; do sleep 0.1; done
mono "$lcd" LCD > afficheur.log &
pids="$pids $!"
MONO_MWF_SCALING=disable LD_PRELOAD="$bin/libwindows.so" mono "$bin/SolriRen.exe"
