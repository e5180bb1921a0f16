#!/bin/sh
# Starts one of the programs (JaldelinTray, JalraRex, JaldelinRestart) from bin/ with what it needs
# from stubs/: the stand-in services (started once in the background and pointed at by the
# settings), the stand-in browser (xdg-open on the PATH) and Mono with backslash paths allowed.
# Usage: stubs/run.sh PROGRAM [ARGUMENTS...]   e.g. stubs/run.sh JalraRex mailto:someone@example.com
# STUB_PORT (default 8480) picks the services' port on 127.0.0.1.
here=$(cd "$(dirname "$0")/.." && pwd)
port=${STUB_PORT:-8480}
settings="${XDG_CONFIG_HOME:-$HOME/.config}/Jaldelin/Settings.xml"
export MONO_IOMAP=all PATH="$here/stubs:$PATH"
if ! curl -s -o /dev/null "http://127.0.0.1:$port/stub/log"; then
  nohup mono "$here/bin/StubServices.exe" "$port" >/tmp/stubservices.log 2>&1 &
  for i in 1 2 3 4 5 6 7 8 9 10; do curl -s -o /dev/null "http://127.0.0.1:$port/stub/log" && break; sleep 0.5; done
fi
mono "$here/bin/StubServices.exe" --configure "$settings" "$port"
program=$1; shift
exec mono "$here/bin/$program.exe" "$@"
