#!/usr/bin/env bash
# Runs the example against the loopback SMTP and FTP stand-ins (servers.py) named by its config: zips a sample folder, mails the zip, lists an FTP folder.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
exe=${1:-$here/bin/Debug/InteropClient.exe}
work=$(mktemp -d)
mkdir -p "$work/folder/sub" "$work/mail" "$work/ftp/reports"
echo first > "$work/folder/a.txt"; echo second > "$work/folder/sub/b.txt"; echo 1,2 > "$work/ftp/reports/r1.csv"
/usr/bin/python3 "$here/servers.py" "$exe.config" "$work/mail" "$work/ftp" > "$work/servers.log" 2>&1 &
pid=$!
trap 'kill $pid 2>/dev/null; rm -rf "$work"' EXIT
until grep -q ready "$work/servers.log"; do kill -0 $pid 2>/dev/null || { cat "$work/servers.log"; exit 1; }; sleep 0.2; done
rc=0; mono "$exe" "$work/folder" "$work/folder.zip" reports || rc=$?
sleep 0.5; grep -v '^ready$' "$work/servers.log" || true
exit $rc
