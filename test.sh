#!/usr/bin/env bash
# Builds the site and the tests, starts the site with the example language file installed in a
# registry of the run's own, runs the tests and stops the site.
set -e
root=$(cd "$(dirname "$0")" && pwd)
export PRESENCEWEB_RUN=${PRESENCEWEB_RUN:-/tmp/presenceweb-test}
export PRESENCEWEB_STUBS="$root/stubs"
export MONO_REGISTRY_PATH="$PRESENCEWEB_RUN/registry"
bash "$root/stop.sh"
rm -rf "$PRESENCEWEB_RUN"
bash "$root/stubs/install-language.sh"
trap 'bash "$root/stop.sh"' EXIT
bash "$root/start.sh"
dotnet test "$root/tests/PresenceWeb.Tests.vbproj" -nologo
