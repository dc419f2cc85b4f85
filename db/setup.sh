#!/usr/bin/env bash
# Instala e inicia o Firebird 3 onde falta, poe a senha masterkey no SYSDBA e cria de novo a base
# DORMENOFB.FDB (a de McBancoFB.ini) a partir de schema.sql.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
DB=/var/lib/firebird/3.0/data/DORMENOFB.FDB
if ! command -v isql-fb >/dev/null; then
  DEBIAN_FRONTEND=noninteractive apt-get install -y firebird3.0-server firebird3.0-utils
fi
pgrep -x firebird >/dev/null || /etc/init.d/firebird3.0 start
for i in $(seq 30); do (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null && break; sleep 1; done
. /etc/firebird/3.0/SYSDBA.password
rm -f "$DB"
isql-fb -q <<SQL
CREATE DATABASE 'localhost:$DB' USER 'SYSDBA' PASSWORD '$ISC_PASSWORD' DEFAULT CHARACTER SET UTF8;
ALTER USER SYSDBA PASSWORD 'masterkey';
COMMIT;
INPUT '$here/schema.sql';
SQL
sed -i 's/^ISC_PASSWORD=.*/ISC_PASSWORD="masterkey"/' /etc/firebird/3.0/SYSDBA.password
echo "base criada: $DB"
