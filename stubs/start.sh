#!/usr/bin/env bash
# Tries UpdateExe as a new user would: starts the update server stand-in (python3's http.server serving
# stubs/server on 127.0.0.1:18080), lays the sample settings beside the built UpdateExe.exe and starts it
# under $DISPLAY through a copy of mono named UpdateExe, so that its single-instance check sees it.
set -e
here=$(cd "$(dirname "$0")" && pwd)
out=$here/../src/bin/Debug/net48
dotnet build "$here/../src/UpdateExe.vbproj" -nologo -v q
cp "$here/OldUpdataFile.dat" "$out/"
mkdir -p "$out/bak"
[ -f "$out/DemoSoft.exe" ] || cp /bin/true "$out/DemoSoft.exe"
cp /usr/bin/mono-sgen "$out/UpdateExe"
python3 -m http.server 18080 --bind 127.0.0.1 --directory "$here/server" >/dev/null 2>&1 &
server=$!
trap 'kill $server' EXIT
sleep 1
cd "$out" && MONO_IOMAP=all ./UpdateExe UpdateExe.exe
