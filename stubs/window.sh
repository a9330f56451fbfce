#!/bin/sh
# Stand-in for a top-level window of another program (JTDX, WSJT-X, Turbo HAMLOG's TThwin):
# holds one window open in the folder that stubs/winapi.c reads until this process is killed.
# Usage: stubs/window.sh CLASS TITLE &
dir=${FT8TOTHW_WINDOWS:-/tmp/ft8tothw_windows}
mkdir -p "$dir"
printf '%s\n%s\n' "$1" "$2" > "$dir/$$"
trap 'rm -f "$dir/$$"; exit 0' INT TERM
while :; do sleep 1 & wait $!; done
