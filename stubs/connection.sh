#!/bin/sh
# Stand-in for the phone's connection manager: sets HKLM\System\state\Connections\Cellular\Count
# in Mono's registry (LocalMachine lives under /etc/mono/registry), 1 when the data connection is
# up, 0 when it is not. PackeSta counts only while it reads 1.
# Usage: stubs/connection.sh 1|0
dir=/etc/mono/registry/LocalMachine/system/state/connections/cellular
mkdir -p "$dir"
printf '<values>\n<value name="Count" type="int">%s</value>\n</values>\n' "${1:-1}" > "$dir/values.xml"
