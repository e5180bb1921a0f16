#!/usr/bin/env bash
# Builds everything and runs the tests under Xvfb, as the README says. Mono's Windows Forms now and then
# brings the test host down (a native crash, or a hang in its X11 driver) in the middle of a run; such an
# aborted or hung run, and only one in which no test failed, is started again, up to six times in all.
# A failed test fails the command. Every attempt's output stays in the log. Prints "N passed, N failed".
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
log=/tmp/jaldelin-tests.log
out=/tmp/jaldelin-tests.attempt
: > "$log"
dotnet build Jaldelin.slnx || exit 1
for attempt in 1 2 3 4 5 6; do
  echo "Test run, attempt $attempt" | tee -a "$log"
  # A session of its own: what the run starts (test host, programs, services) is ended with it, and nothing else.
  setsid bash -c 'echo $$ > /tmp/jaldelin-tests.sid; exec timeout 300 xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test Jaldelin.slnx --no-build --logger "console;verbosity=normal"' 2>&1 | tee "$out"
  rc=${PIPESTATUS[0]}
  kill -KILL -- -"$(cat /tmp/jaldelin-tests.sid)" 2>/dev/null
  cat "$out" >> "$log"
  passed=$(grep -cE '^\s+Passed ' "$out")
  failed=$(grep -cE '^\s+Failed ' "$out")
  [ "$failed" = 0 ] && { [ "$rc" = 124 ] || grep -q "Test Run Aborted" "$out"; } || break
  echo "The test host went down (attempt $attempt); running the tests again." | tee -a "$log"
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ] || exit 1
exit $rc
