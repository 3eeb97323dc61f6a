#!/usr/bin/env bash
# Builds everything, serves the example site (example/start.sh), waits until it answers, runs
# every test of the solution against it, and stops the host. Exits non-zero when a test fails.
set -u
cd "$(dirname "$0")"
export EXAMPLE_PORT=${EXAMPLE_PORT:-8080}
log=$(mktemp)
bash example/start.sh > "$log" 2>&1 &
host=$!
trap 'kill $host 2>/dev/null; wait $host; rm -f "$log"' EXIT
# The first request compiles the page, which takes some seconds.
for _ in $(seq 180); do
  curl -sf -o /dev/null "http://127.0.0.1:$EXAMPLE_PORT/" && break
  kill -0 $host 2>/dev/null || { cat "$log"; exit 1; }
  sleep 1
done
dotnet test WebControls.sln --no-build
