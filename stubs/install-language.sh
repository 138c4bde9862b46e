#!/usr/bin/env bash
# Installs the example language file of the translator stand-in: registers this folder, which
# holds it, under the registry value that StringConst.Translate reads, in Mono's machine registry
# (MONO_REGISTRY_PATH, or /etc/mono/registry). The translator notes untranslated words beside it.
set -e
here=$(cd "$(dirname "$0")" && pwd)
registry=${MONO_REGISTRY_PATH:-/etc/mono/registry}
path=$(sed -n 's/.*\.RegistryPath = "\(.*\)".*/\1/p' "$here/../src/StringConst.vb")
name=$(sed -n 's/.*\.RegistryKey = "\(.*\)".*/\1/p' "$here/../src/StringConst.vb")
keydir="$registry/LocalMachine/$(printf '%s' "$path" | tr 'A-Z\\' 'a-z/')"
mkdir -p "$keydir"
printf '<values>\n<value name="%s"\ntype="string">%s</value>\n</values>\n' "$name" "$here" > "$keydir/values.xml"
echo "language folder $here registered at $keydir"
