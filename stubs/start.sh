#!/usr/bin/env bash
# Starts a program of the application folder (app/) here, with stand-ins for its hosts:
# the update server (update/, served by python3 -m http.server on the port of xml/server.xml),
# the support server (support.py, through http_proxy; left out with --offline), Windows Explorer
# (explorer/ on PATH) and the registry's installed learning materials (registry/ and tananyag/,
# copied to a temporary folder). The servers run until every program the start led to has ended.
# Usage: bash stubs/start.sh RegAszisztens.exe|upgrade.exe [--offline]
set -eu
stubs=$(cd "$(dirname "$0")" && pwd)
app=$stubs/../app
exe=${1:?RegAszisztens.exe vagy upgrade.exe}
port=$(sed -n 's|.*http://127\.0\.0\.1:\([0-9]*\)/.*|\1|p' "$app/xml/server.xml")
work=$(mktemp -d)
pids=()
trap 'kill "${pids[@]}" 2>/dev/null; rm -rf "$work"' EXIT

cp -r "$stubs/tananyag" "$stubs/registry" "$work/"
sed -i "s|@TANANYAG@|$work/tananyag|" "$work/registry/LocalMachine/software/wow6432node/brinoria/values.xml"

python3 -m http.server "$port" --bind 127.0.0.1 --directory "$stubs/update" >"$work/update.log" 2>&1 &
pids+=($!)
if [ "${2:-}" != --offline ]; then
  python3 "$stubs/support.py" $((port + 1)) >"$work/support.log" 2>&1 &
  pids+=($!)
  export http_proxy=http://127.0.0.1:$((port + 1))/ no_proxy=127.0.0.1,localhost
fi
sleep 1

export MONO_IOMAP=all MONO_REGISTRY_PATH=$work/registry PATH=$stubs/explorer:$PATH
tag=$$-$RANDOM
cd "$app"
START_TAG=$tag mono "$exe" || true
# RegAszisztens restarts itself through upgrade.exe: wait for every process of this start
while grep -qsxz "START_TAG=$tag" /proc/[0-9]*/environ; do sleep 1; done
