#!/usr/bin/env bash
# Serves a copy of the site as start.sh does, on its own port and with its own database, runs the tests and stops it.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v q
export PORT=8090 RUN=$(mktemp -d)
export SITE=$RUN/site HOSTDISCOVERY_URL=http://127.0.0.1:$PORT/ HOSTDISCOVERY_DB=$RUN/site/App_Data/hosts.db
cp -r src "$SITE" && rm -f "$HOSTDISCOVERY_DB"
trap 'bash start.sh stop' EXIT
bash start.sh
dotnet test tests/Tests.vbproj
