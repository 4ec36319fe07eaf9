#!/usr/bin/env bash
# Stand-in for the host program's install: lays out INSTALLDIR/Common with the host stand-in
# (Logic.VB.Main.dll, its settings LogicHost.ini and the company database Data/C001.db made from
# company.sql) and writes installpath = INSTALLDIR under HKEY_LOCAL_MACHINE\Software\CysaVia\nxeeZee
# in Mono's registry, kept under $MONO_REGISTRY_PATH (default /etc/mono/registry).
# Usage: install-host.sh INSTALLDIR [path of Logic.VB.Main.dll]
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$1/Common/Data"
dir=$(cd "$1" && pwd)
cp "${2:-$here/LogicHost/bin/Debug/net48/Logic.VB.Main.dll}" "$here/LogicHost/LogicHost.ini" "$dir/Common/"
rm -f "$dir/Common/Data/C001.db"
sqlite3 "$dir/Common/Data/C001.db" < "$here/LogicHost/company.sql"
key="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/cysavia/nxeezee"
mkdir -p "$key"
printf '<values>\n<value name="installpath" type="string">%s</value>\n</values>\n' "$dir" > "$key/values.xml"
