#!/bin/bash
# Builds the site and starts its mail server, the Mono FastCGI server and nginx on
# http://127.0.0.1:8080/. With no arguments it runs until Ctrl-C; with a command, such as
# ./start.sh dotnet test tests, it runs that command against the started site, then stops all three.
set -e
cd "$(dirname "$0")"
root=$PWD
dotnet build src
mkdir -p run
pids=()
trap 'kill "${pids[@]}" 2>/dev/null; wait' EXIT
trap 'exit 130' INT TERM
/usr/bin/python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:2525 >>run/mail.log 2>&1 &
pids+=($!)
(cd src && PATH="$root/stubs:$PATH" exec fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 >>"$root/run/fastcgi.log" 2>&1) &
pids+=($!)
nginx -p "$root/" -c "$root/host/nginx.conf" &
pids+=($!)
for port in 2525 9000 8080; do
    until (echo >/dev/tcp/127.0.0.1/$port) 2>/dev/null; do sleep 0.5; done
done
echo "Site at http://127.0.0.1:8080/ (mail in run/mail.log, log files in src/log/)"
if [ $# -gt 0 ]; then "$@"; else wait; fi
