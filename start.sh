#!/usr/bin/env bash
# Starts HPBsetup here as a user would: 7-Zip and the decoder stand-ins from stubs/Zipper as
# /Zipper, the key and ad server stand-in on 127.0.0.1:$PORT (8765), the Explorer stand-in on
# PATH, and the program run from a copy in run/ whose two server addresses point at the stand-in.
set -e
here=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8765}
dotnet build "$here/src/HPBsetup.vbproj" -nologo -v q
dotnet build "$here/stubs/Server/Server.vbproj" -nologo -v q
ln -sfn "$here/stubs/Zipper" /Zipper
mkdir -p "$here/run"
cp -r "$here/src/bin/Debug/net48/." "$here/run/"
sed -i "s#https://login.example/bios-login/#http://127.0.0.1:$port/#; s#http://ads.example/bios-login/#http://127.0.0.1:$port/#" "$here/run/HPBsetup.exe.config"
mono "$here/stubs/Server/bin/Debug/net48/Server.exe" "$port" &
trap 'kill $!' EXIT
cd "$here/run"
export PATH="$here/stubs:$PATH"
if [ -n "${DISPLAY:-}" ]; then mono HPBsetup.exe; else xvfb-run -a mono HPBsetup.exe; fi
