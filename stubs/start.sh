#!/bin/sh
# Starts AutoUpdate here as on a Windows machine: builds it, puts the stand-ins beside
# AutoUpdate.exe (the main program "OBERON.exe" and "OBERON Center.exe", and the Windows calls
# in libkernel32.so and libuser32.so), starts the main program stand-ins as the running main
# program, then starts AutoUpdate from that folder, under Xvfb unless DISPLAY is set.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
out="$root/AutoUpdate/src/bin/Debug/net48"
dotnet build "$root/AutoUpdate/src" -v q -nologo
gcc -o "$out/OBERON.exe" "$root/stubs/main_program.c"
cp "$out/OBERON.exe" "$out/OBERON Center.exe"
gcc -shared -fPIC -o "$out/libkernel32.so" "$root/stubs/winapi.c"
cp "$out/libkernel32.so" "$out/libuser32.so"
cd "$out"
./OBERON.exe &
"./OBERON Center.exe" &
if [ -n "$DISPLAY" ]; then mono AutoUpdate.exe; else xvfb-run -a mono AutoUpdate.exe; fi
