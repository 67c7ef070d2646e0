#!/usr/bin/env bash
# Builds both programs (into app/) and their tests, then runs the tests under Mono, with Xvfb
# where no X display is given.
set -eu
cd "$(dirname "$0")/.."
for p in UpgradeTests RegAszisztensTests; do
  dotnet build "tests/$p/$p.vbproj" -nologo -v q
done
if [ -z "${DISPLAY:-}" ]; then
  n=90
  while [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
  Xvfb :$n -screen 0 1280x1024x24 -nolisten tcp -noreset >/dev/null 2>&1 &
  trap "kill $!" EXIT
  export DISPLAY=:$n
  sleep 2
fi
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48
status=0
for p in UpgradeTests RegAszisztensTests; do
  out=tests/$p/bin/Debug/net48
  # the runner beside the tests, so that the updater's log (next to the running exe) lands there
  cp "$runner"/xunit.console.exe* "$runner"/xunit.runner.*.dll "$out/"
  MONO_IOMAP=all timeout 600 mono "$out/xunit.console.exe" "$out/$p.dll" -noshadow || status=1
done
exit $status
