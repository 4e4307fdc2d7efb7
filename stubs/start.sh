#!/usr/bin/env bash
# Starts the updater here against stand-ins: the update server is python3's static file server on
# 127.0.0.1 serving stubs/server, which holds the stand-in legacy app; a running legacy app is a copy
# of /bin/sleep named "IXVAREL App Legacy".
set -eu
cd "$(dirname "$0")/.."
port=${PORT:-8481}
dotnet build src -o src/bin/start
dotnet build stubs/LegacyApp -o stubs/server/LegacyAppUpdater
sed -i "s#key=\"UpdateUrl\" value=\"[^\"]*\"#key=\"UpdateUrl\" value=\"http://127.0.0.1:$port/LegacyAppUpdater/IXVAREL App Legacy.exe\"#" src/bin/start/NorvaDor.exe.config
python3 -m http.server "$port" --bind 127.0.0.1 --directory stubs/server &
server=$!
trap 'kill $server' EXIT
cp /bin/sleep "src/bin/start/IXVAREL App Legacy"
"src/bin/start/IXVAREL App Legacy" 600 &
cd src/bin/start
MONO_IOMAP=all xvfb-run -a mono NorvaDor.exe
