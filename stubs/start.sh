#!/usr/bin/env bash
# Starts the program with the instrument stand-in on port COM3 of its working folder: builds what
# it needs, makes COM3 a pseudo-terminal whose other end is the stand-in, and starts the program
# with the library that lets Mono's SerialPort open a pseudo-terminal. Arguments go to the
# stand-in (data files, --model touch|color|qd); without any it loads the sample files.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
out="$here/../src/bin/Debug/net48"
dotnet build -v q -nologo "$here/../src/Stripemaster.vbproj" >/dev/null
dotnet build -v q -nologo "$here/instrument/Instrument.vbproj" >/dev/null
gcc -shared -fPIC -o "$out/ptyioctl.so" "$here/ptyioctl.c" -ldl
[ $# -gt 0 ] || set -- "$here/instrument/data/touch.csv" "$here/instrument/data/touch.csv"
stand_in_args=()
for argument in "$@"; do
    if [ -e "$argument" ]; then stand_in_args+=("$(realpath "$argument")"); else stand_in_args+=("$argument"); fi
done
cd "$out"
# Under MONO_IOMAP, Mono's Shell finds bin\unzip.exe as bin/unzip.exe and starts the file named
# bin\unzip.exe, backslash included, so the stand-in goes under both names.
cp "$here/unzip.sh" bin/unzip.exe
cp "$here/unzip.sh" 'bin\unzip.exe'
socat pty,link=COM3,raw,echo=0 EXEC:"mono $here/instrument/bin/Debug/net48/Instrument.exe ${stand_in_args[*]}" &
stand_in=$!
trap 'kill $stand_in 2>/dev/null' EXIT
while [ ! -e COM3 ]; do sleep 0.1; done
# Holding COM3 open keeps the stand-in running between the program's opens of the port.
exec 3<>COM3
run="mono Stripemaster.exe"
[ -n "${DISPLAY:-}" ] || run="xvfb-run -a -s '-screen 0 1280x1024x24' $run"
LD_PRELOAD="$out/ptyioctl.so" LD_LIBRARY_PATH="$out" MONO_IOMAP=all eval "$run"
