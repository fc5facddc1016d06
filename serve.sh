#!/bin/bash
# Builds the site and the report-server stand-in, and serves both on http://127.0.0.1:8391/ until
# stopped. With a command after it, runs that command once the site is up, then stops the servers.
set -e
cd "$(dirname "$0")"
dotnet build stubs/ReportServer -nologo -v q
mkdir -p obj/nginx
trap 'kill $(jobs -p) 2>/dev/null' EXIT
fastcgi-mono-server4 /applications=/:"$PWD/src",/ReportServer:"$PWD/stubs/ReportServer" /socket=tcp:127.0.0.1:9391 &
nginx -p "$PWD/" -c host/nginx.conf &
if [ $# = 0 ]; then wait; fi
for port in 9391 8391; do until (: >/dev/tcp/127.0.0.1/$port) 2>/dev/null; do sleep 1; done; done
"$@"
