#!/bin/sh
# Builds the stand-in library (winapi.c) and puts it, with the Mono dllmap that points the
# program's user32, KERNEL32.DLL and Hamlog50.dll at it, into each folder given.
# Usage: stubs/build.sh FOLDER...   (the folders of FT8toThw.exe and of the test assembly)
set -e
here=$(cd "$(dirname "$0")" && pwd)
gcc -shared -fPIC -O2 -Wall -o "$here/libwinapi.so" "$here/winapi.c"
for d in "$@"; do
  mkdir -p "$d"
  cp "$here/libwinapi.so" "$d/"
  cp "$here/FT8toThw.exe.config" "$d/"
done
