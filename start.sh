#!/usr/bin/env bash
# Builds youtubeplay and starts it, with the video service stand-in as its HTTP proxy.
# Usage: ./start.sh [file.flv]
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
port=${VIDEOSERVICE_PORT:-8480}
dotnet build "$here/src/youtubeplay.vbproj" -v q -nologo >/dev/null
dotnet build "$here/stubs/VideoService/VideoService.vbproj" -v q -nologo >/dev/null
dotnet build "$here/stubs/StreamingPlayer/StreamingPlayer.vbproj" -v q -nologo >/dev/null
mono "$here/stubs/VideoService/bin/Debug/net48/VideoService.exe" "$port" &
service=$!
trap 'kill $service' EXIT
http_proxy=http://127.0.0.1:$port MONO_IOMAP=all mono "$here/src/bin/Debug/net48/youtubeplay.exe" "$@"
