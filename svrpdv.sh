#!/usr/bin/env bash
# Builds SvrPdv and its stand-ins and lays them out as installed on a point-of-sale server:
#   bash svrpdv.sh start <licence> [bak]   starts the SQL Server stand-in and the program under Xvfb
#   bash svrpdv.sh test [xunit options]    builds everything and runs the tests
# The program builds its paths from the first two characters of its working directory, so it runs
# from $RAIZ/Pos and every path lands under $RAIZ (default /p).
set -eu
cd "$(dirname "$0")"
export RAIZ=${RAIZ:-/p} PUERTO=${PUERTO:-14330} SMTP_PUERTO=${SMTP_PUERTO:-2525}
export programfiles=$RAIZ/Archivos MONO_IOMAP=all LANG=es_MX.UTF-8
VENTA="$programfiles/Sistemas SIERRA/Punto de Venta" UTILES="$programfiles/Utilerias SIERRA/Utilerias de Base de Datos SQL"
mkdir -p "$RAIZ/Pos" "$RAIZ/SierraBD/Pdv" "$RAIZ/SierraDocs/Pdv" "$RAIZ/Pruebas" "$RAIZ/Sql" "$VENTA" "$UTILES" "$programfiles/Business Objects/Common/2.8/bin"
(
  flock 9
  for p in tests/SvrPdv.Tests/SvrPdv.Tests.vbproj stubs/SqlServer/SqlServer.vbproj stubs/Programas/Programas.vbproj; do
    LANG=C dotnet build "$p" -nologo -v q > /tmp/svrpdv-build.log || { grep -E " error " /tmp/svrpdv-build.log | sort -u; exit 1; }
  done
  cp -r src/bin/Debug/. "$VENTA/"
  cp -r tests/SvrPdv.Tests/bin/Debug/. "$RAIZ/Pruebas/"
  cp -r stubs/SqlServer/bin/Debug/. "$RAIZ/Sql/"
  cp src/Sql/*.sql "$RAIZ/Sql/"
  for p in VtaPdv ImpPdv CiePdv; do cp stubs/Programas/bin/Debug/Programa.exe "$VENTA/$p.exe"; done
  cp stubs/Programas/bin/Debug/Programa.exe "$UTILES/notepad.exe"
  install -D -m 644 src/Reps/cyrNotaC000.rpt "$programfiles/Sistemas SIERRA/Punto de Venta/Reps/cyrNotaC000.rpt"
) 9> /tmp/svrpdv-build.lock
touch "$programfiles/Business Objects/Common/2.8/bin/Crystal_Runtime2008.txt"
pkill -f "SqlServer.exe $PUERTO " || true
mono "$RAIZ/Sql/SqlServer.exe" "$PUERTO" "$RAIZ/SierraBD/Pdv" "$RAIZ/Sql" "$RAIZ" > "$RAIZ/SqlServer.log" 2>&1 &
SQL=$!
trap 'kill $SQL 2>/dev/null || true' EXIT
sleep 2
case "${1:-test}" in
  start)
    shift
    cd "$RAIZ/Pos" && xvfb-run -a mono "$VENTA/SvrPdv.exe" "$1" "127.0.0.1,$PUERTO" "${@:2}" ;;
  test)
    shift || true
    rm -rf "$RAIZ/Correo"
    /usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$SMTP_PUERTO" -c aiosmtpd.handlers.Mailbox "$RAIZ/Correo" &
    SMTP=$!
    trap 'kill $SQL $SMTP 2>/dev/null || true' EXIT
    RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
    cd "$RAIZ/Pos"
    set +e
    xvfb-run -a mono "$RUNNER" "$RAIZ/Pruebas/SvrPdv.Tests.dll" -parallel none -noshadow "$@" | tee "$RAIZ/pruebas.log"
    rc=${PIPESTATUS[0]}
    grep -E "Total: [0-9]+" "$RAIZ/pruebas.log" | tail -1 | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/echo "$((\1-\3-\4)) passed, \3 failed, \4 skipped"/e'
    exit $rc ;;
esac
