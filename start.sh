#!/usr/bin/env bash
# Starts what the client needs on 127.0.0.1 and then the client: the database (database/start.sh), the back-end
# stand-in (stubs/BackEnd, port 8090), the handset simulator (stubs/DeviceSimulator, port 9250), then TalvaTix
# (under Xvfb when there is no display). What it started is stopped when the client exits.
set -u
here="$(cd "$(dirname "$0")" && pwd)"
cd "$here"
out=bin/Debug/net48
# What it runs on, installed where missing as .ci/run does; Inventory Scan and the service documents' PDF are
# handed to xdg-open (xdg-utils).
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb"
[ -x /usr/lib/postgresql/15/bin/initdb ] || need="$need postgresql"
command -v xdg-open >/dev/null || need="$need xdg-utils"
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi
dotnet build Enterprise.sln -nologo -v q >/dev/null || { echo "build failed: dotnet build Enterprise.sln"; exit 1; }
bash database/start.sh || exit 1
export MONO_IOMAP=all
# The workstation's clock is in the seeded location's time zone (Attleboro, UTC-5 with DST): fMain checks it at login.
export TZ=America/New_York
# ... and its culture US English: the invoice forms read their $ amounts back from the text boxes.
export LANG=en_US.UTF-8
pids=()
trap 'kill "${pids[@]}" 2>/dev/null' EXIT
mono "stubs/BackEnd/$out/BackEnd.exe" --port 8090 & pids+=($!)
mono "stubs/DeviceSimulator/$out/DeviceSimulator.exe" --port 9250 & pids+=($!)
sleep 2
client="TalvaTix/$out/TalvaTix.exe"
if [ -n "${DISPLAY:-}" ]; then mono "$client" "$@"; else xvfb-run -a -s "-screen 0 1600x1000x24" mono "$client" "$@"; fi
