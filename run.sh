#!/usr/bin/env bash
# ./run.sh test                               builds everything and runs the tests
# ./run.sh start [--domain-type N] [book.xlsx]  builds, starts the server stand-in on PORT (8090)
#                                              and the Excel stand-in with the add-in loaded
set -e
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/tests/Tests.vbproj" -nologo -v q -clp:ErrorsOnly
case "$1" in
  test)
    cd "$here/tests/bin/Debug/net48"
    XDG_CONFIG_HOME=$(mktemp -d) mono "$(dotnet nuget locals global-packages -l | sed "s/^[^/]*//")/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" Tests.dll -parallel none ;;
  start)
    shift
    port=${PORT:-8090}
    mono "$here/stubs/Server/bin/Debug/net48/DataServer.exe" "$port" &
    trap 'kill $!' EXIT
    # The add-in's own override file names the servers; under Mono it is read from the working folder.
    # A Private build (--domain-type 3) goes without it, to the address saved in its settings.
    rm -f 'C:\excel_plugin.txt'
    args="$*"
    [ "$args" != "${args#--domain-type 3}" ] || printf 'http://127.0.0.1:%s,http://127.0.0.1:%s/api' "$port" "$port" > 'C:\excel_plugin.txt'
    mono "$here/stubs/Excel/bin/Debug/net48/ExcelStandIn.exe" "$@" ;;
esac
