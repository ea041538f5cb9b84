#!/bin/sh
# Stand-in for the adapter's own PC program, which records the adapter chosen in its COM port
# settings: writes the adapter name given as $1 where Get_LastVendor reads it under Mono
# (HKEY_CURRENT_USER\Software\Solmeza MIRABEX\Solmeza MIRABEX PC Diagnostics, value Vendor).
set -e
[ -n "$1" ] || { echo "usage: $0 ADAPTER-NAME" >&2; exit 2; }
key="$HOME/.mono/registry/CurrentUser/software/solmeza mirabex/solmeza mirabex pc diagnostics"
mkdir -p "$key"
printf '<values>\n<value name="Vendor"\ntype="string">%s</value>\n</values>\n' "$1" > "$key/values.xml"
