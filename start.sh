#!/bin/sh
# Builds and starts BridgeMAP under Mono with its stand-ins from stubs/ (see README.md):
#   sh start.sh i   with the office share (stubs/share, linked at the share's path)
#   sh start.sh e   with the website (stubs/website, reached through http_proxy)
#   sh start.sh s   standalone (the default)
set -e
here=$(cd "$(dirname "$0")" && pwd)
share=/fileserver.example/Public/Bridge/BridgeMAP/Data
dotnet build -v q --nologo "$here/src" >/dev/null
rm -rf "$share"
unset http_proxy
case "${1:-s}" in
i) mkdir -p "$(dirname "$share")"; ln -s "$here/stubs/share" "$share" ;;
e) dotnet build -v q --nologo "$here/stubs/website" >/dev/null
   mono "$here/stubs/website/bin/Debug/net48/Website.exe" 18080 "$here/stubs/website" &
   site=$!; export http_proxy=http://127.0.0.1:18080 ;;
esac
export PATH="$here/stubs:$PATH" MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then run=; else run="xvfb-run -a"; fi
$run mono "$here/src/bin/Debug/net48/BridgeMAP.exe" || true
[ -z "$site" ] || kill $site
