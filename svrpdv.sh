#!/usr/bin/env bash
# Builds SvrPdv and its stand-ins and lays them out as installed on a point-of-sale server:
#   bash svrpdv.sh start <licence> [bak]   starts the SQL Server stand-in and the program under Xvfb
#   bash svrpdv.sh test                    builds everything and runs the tests
# The program builds its paths from the first two characters of its working directory, so it runs
# from $RAIZ/Pos and every path lands under $RAIZ (default /p).
set -eu
cd "$(dirname "$0")"
export RAIZ=${RAIZ:-/p} PUERTO=${PUERTO:-14330}
export programfiles=$RAIZ/Archivos MONO_IOMAP=all LANG=es_MX.UTF-8
VENTA="$programfiles/Punto de Venta"
dotnet build tests/SvrPdv.Tests/SvrPdv.Tests.vbproj -nologo -v q
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
dotnet build stubs/Programas/Programas.vbproj -nologo -v q
mkdir -p "$RAIZ/Pos" "$RAIZ/SierraBD/Pdv" "$RAIZ/SierraDocs/Pdv" "$VENTA" "$programfiles/Business Objects/Common/2.8/bin"
touch "$programfiles/Business Objects/Common/2.8/bin/Crystal_Runtime2008.txt"
cp -r src/bin/Debug/. "$VENTA/"
for p in VtaPdv ImpPdv CiePdv; do cp stubs/Programas/bin/Debug/Programa.exe "$VENTA/$p.exe"; done
cp stubs/Programas/bin/Debug/Programa.exe "$programfiles/notepad.exe"
pkill -f "SqlServer.exe $PUERTO" || true
mono stubs/SqlServer/bin/Debug/SqlServer.exe "$PUERTO" "$RAIZ/SierraBD/Pdv" "$PWD/src/Sql" "$RAIZ" > "$RAIZ/SqlServer.log" 2>&1 &
SQL=$!
trap 'kill $SQL 2>/dev/null || true' EXIT
sleep 2
case "${1:-test}" in
  start)
    shift
    cd "$RAIZ/Pos" && xvfb-run -a mono "$VENTA/SvrPdv.exe" "$1" "127.0.0.1,$PUERTO" "${@:2}" ;;
  test)
    python3 -m aiosmtpd -n -l 127.0.0.1:2525 &
    SMTP=$!
    trap 'kill $SQL $SMTP 2>/dev/null || true' EXIT
    RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
    cd "$RAIZ/Pos"
    set +e
    xvfb-run -a mono "$RUNNER" "$OLDPWD/tests/SvrPdv.Tests/bin/Debug/SvrPdv.Tests.dll" -parallel none -noshadow | tee "$RAIZ/pruebas.log"
    rc=${PIPESTATUS[0]}
    grep -E "Total: [0-9]+" "$RAIZ/pruebas.log" | tail -1 | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/echo "$((\1-\3-\4)) passed, \3 failed, \4 skipped"/e'
    exit $rc ;;
esac
