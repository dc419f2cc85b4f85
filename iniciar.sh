#!/usr/bin/env bash
# Starts the program as its user would: the Firebird database (made by db/setup.sh when missing),
# the stand-in API of stubs/, then the window under Mono (under xvfb-run where no display is set).
set -euo pipefail
cd "$(dirname "$0")"
grep -q sincronismo.example /etc/hosts || echo "127.0.0.1 sincronismo.example" >> /etc/hosts
if [ -f /var/lib/firebird/3.0/data/DORMENOFB.FDB ]; then
  pgrep -x firebird >/dev/null || /etc/init.d/firebird3.0 start
else
  db/setup.sh
fi
dotnet build -v q src/Clubedepromocoes.vbproj
dotnet build -v q stubs/ApiStandIn.vbproj
mono stubs/bin/Debug/net48/ApiStandIn.exe loja:segredo stubs/dados stubs/recebidos.txt http://localhost:8085/ 'http://*:80/ws/' &
trap 'kill $!' EXIT
cd src/bin/Debug/net48
export LANG=pt_BR.UTF-8 MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono Clubedepromocoes.exe; else xvfb-run -a mono Clubedepromocoes.exe; fi
