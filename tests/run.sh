#!/usr/bin/env bash
# Builds everything and runs the tests under Xvfb, as the README says. Mono's Windows Forms now and then
# brings the test host down (a native crash, or a hang in its X11 driver) in the middle of a run; such an
# aborted or hung run, and only such a run, is started again, up to six times in all.
# Prints "N passed, N failed".
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Jaldelin.slnx || exit 1
for attempt in 1 2 3 4 5 6; do
  timeout 300 xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test Jaldelin.slnx --no-build 2>&1 | tee /tmp/jaldelin-tests.log
  rc=${PIPESTATUS[0]}
  pkill -f testhost.net48; pkill -f "bin/StubServices.exe"; pkill -f "bin/JaldelinTray.exe"; pkill -f "bin/JalraRex.exe"
  [ "$rc" = 124 ] || grep -q "Test Run Aborted" /tmp/jaldelin-tests.log || break
  echo "The test host went down (attempt $attempt); running the tests again."
done
grep -E "^(Passed|Failed)!" /tmp/jaldelin-tests.log | sed -E 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/' | tail -1
exit $rc
