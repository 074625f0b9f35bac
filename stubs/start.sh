#!/bin/bash
# Starts BrilaLia against the ES_Info stand-in (stubs/ESInfo) on 127.0.0.1:${PORT:-8731}, with a
# fresh copy of the sample registry (stubs/registry) as HKLM, on the current display.
set -e
cd "$(dirname "$0")/.."
PORT=${PORT:-8731}
dotnet build -v q src >/dev/null
dotnet build -v q stubs/ESInfo >/dev/null
export MONO_REGISTRY_PATH=$(mktemp -d)
cp -r stubs/registry/. "$MONO_REGISTRY_PATH"
sed -i "s|<value>http[^<]*</value>|<value>http://127.0.0.1:$PORT/Info/Info.svc</value>|" src/bin/Debug/net48/BrilaLia.exe.config
mono stubs/ESInfo/bin/Debug/net48/ESInfo.exe "$PORT" &
trap "kill $!" EXIT
until (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; do sleep 0.2; done
mono src/bin/Debug/net48/BrilaLia.exe
echo "Registry written to $MONO_REGISTRY_PATH"
