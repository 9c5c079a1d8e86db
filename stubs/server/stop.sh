#!/bin/bash
# Stops the central-server stand-in started by start.sh (shows the program's
# "server not reachable" path). Does nothing when it is not running.
DIR=/tmp/elrenor/server
PID=$DIR/mysqld.pid

[ -f "$PID" ] || exit 0
P=$(cat "$PID")
# Only a mariadbd running on this datadir is stopped (the pid file may be stale).
grep -qa "$DIR" /proc/$P/cmdline 2>/dev/null || exit 0
kill "$P" 2>/dev/null || exit 0
for i in $(seq 1 60); do
    kill -0 "$P" 2>/dev/null || exit 0
    sleep 1
done
echo "server stand-in (pid $P) did not stop" >&2
exit 1
