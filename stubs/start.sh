#!/bin/sh
# Builds MailManager and starts it under Xvfb with the stand-ins of stubs/ (see README): the
# commands in stubs/cmd first on PATH, Mono's local event log in ./EventLog, and the mail service
# installed, stopped, in the stand-in service manager's state file.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$root/src/MailManager.vbproj" -nologo -v q
cd "$root/src/bin/Debug/net48"
mkdir -p EventLog/Application
grep -qs '^BeltaraSMTP	' services.state || printf 'BeltaraSMTP\tStopped\tAuto\n' >> services.state
export PATH="$root/stubs/cmd:$PATH" MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$PWD/EventLog"
exec xvfb-run -a -s "-screen 0 1024x768x24" mono MailManager.exe
