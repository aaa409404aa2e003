#!/usr/bin/env bash
# Builds and runs all tests: under Mono, on an Xvfb display of their own (the first free one,
# stopped afterwards), with paths mapped and a fresh data folder.
cd "$(dirname "$0")" || exit 1
bash install.sh || exit 1
export MONO_IOMAP=all XDG_DATA_HOME=$(mktemp -d)
Xvfb -displayfd 3 -nolisten tcp 3>"$XDG_DATA_HOME/display" 2>/dev/null &
xvfb=$!
for ((i = 0; i < 300; i++)); do [ -s "$XDG_DATA_HOME/display" ] && break; sleep 0.1; done
export DISPLAY=:$(cat "$XDG_DATA_HOME/display")
dotnet test tests/ScorebookAPIFetch.Tests.vbproj "$@"
status=$?
kill $xvfb
rm -rf "$XDG_DATA_HOME"
exit $status
