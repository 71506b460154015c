#!/bin/sh
# Starts the local update server with UPDATE_ZIP, then the updater in GAME_FOLDER (made if new), with
# the updater, Unzip.exe and the game stand-in copied there: sh start.sh GAME_FOLDER UPDATE_ZIP
set -e
root=$(cd "$(dirname "$0")" && pwd)
port=${FTP_PORT:-2121}
served=$(mktemp -d)
cp "$2" "$served/DeerDays.Zip"
mkdir -p "$1"
cp "$root"/src/bin/Debug/net48/* "$root/stubs/Unzip.exe" "$root/stubs/Deer Days.exe" "$1"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p "$port" -u FTP_USER -P FTP_PASSWORD -d "$served" 2>/dev/null &
trap 'rm -r "$served"; kill $!' EXIT
cd "$1"
PATH="$root/stubs:$PATH" FTP_HOST="127.0.0.1:$port" MONO_IOMAP=all mono AutoUpdate.exe
