#!/usr/bin/env bash
# Builds the program and the stand-in Scorebook API, starts the stand-in on 127.0.0.1 unless it
# runs already, writes a settings file that points at it where none exists yet, and starts the
# program under Mono on the user's display, with stubs/ (explorer.exe) on PATH.
cd "$(dirname "$0")" || exit 1
bash install.sh || exit 1
dotnet build src/ScorebookAPIFetch.vbproj && dotnet build stubs/ScorebookAPI/ScorebookAPI.vbproj || exit 1
port=${SCOREBOOK_API_PORT:-5807}
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
if ! listening; then
  nohup mono stubs/ScorebookAPI/bin/Debug/net48/ScorebookAPI.exe "$port" "$PWD/stubs/ScorebookAPI/ScorebookData.json" >/dev/null 2>&1 &
  for ((i = 0; i < 300 && ! listening; i++)); do sleep 0.1; done
fi
folder=${XDG_DATA_HOME:-$HOME/.local/share}/ObraVia/ScorebookAPI
if [ ! -e "$folder/ScorebookSettings.xml" ]; then
  mkdir -p "$folder"
  printf '<?xml version="1.0" encoding="utf-8"?>\n<clsSettings>\n  <APIBaseURL>%s</APIBaseURL>\n</clsSettings>\n' \
    "http://127.0.0.1:$port/scorebook/api" > "$folder/ScorebookSettings.xml"
fi
PATH=$PWD/stubs:$PATH MONO_IOMAP=all exec mono src/bin/Debug/net48/ScorebookAPIFetch.exe
