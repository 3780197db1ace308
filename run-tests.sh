#!/usr/bin/env bash
# Builds IxneLia and runs its tests against a local MariaDB and the stand-in services.
# Starts MariaDB if it is not running, creates the database and user, loads src/sql/IxneLia.sql.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
PORT=18765

# MariaDB: table names compare case-insensitively, as on the ERP's servers
if [ ! -f /etc/mysql/mariadb.conf.d/99-ixnelia.cnf ]; then
  printf '[mysqld]\nlower_case_table_names=1\n' > /etc/mysql/mariadb.conf.d/99-ixnelia.cnf
  service mariadb stop >/dev/null 2>&1 || true
fi
mysqladmin ping >/dev/null 2>&1 || service mariadb start
mariadb -e "CREATE DATABASE IF NOT EXISTS ixnelia CHARACTER SET utf8mb4;
  CREATE USER IF NOT EXISTS 'ixnelia'@'localhost' IDENTIFIED BY 'ixnelia';
  CREATE USER IF NOT EXISTS 'ixnelia'@'127.0.0.1' IDENTIFIED BY 'ixnelia';
  GRANT ALL ON ixnelia.* TO 'ixnelia'@'localhost'; GRANT ALL ON ixnelia.* TO 'ixnelia'@'127.0.0.1';"
mariadb ixnelia < src/sql/IxneLia.sql
mkdir -p /tmp/ixnelia/temp /tmp/ixnelia/daten

dotnet build IxneLia.sln -nologo -v q -clp:ErrorsOnly

# the stand-in services the jobs talk to
SVC=$(mktemp -d)
mono stubs/Services/bin/Debug/net48/Services.exe $PORT "$SVC" examples/IxneLiaHost/services.json > "$SVC.log" 2>&1 &
SVCPID=$!
trap 'kill $SVCPID 2>/dev/null || true' EXIT
for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null && break; sleep 0.2; done

cd tests/IxneLia.Tests/bin/Debug/net48
rc=0
xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe IxneLia.Tests.dll -parallel none < /dev/null | tee "$SVC.tests" || rc=$?
# the closing line in the plain form: N passed, N failed
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$SVC.tests" |
  awk '{print $1-$2-$3-$4 " passed, " $2+$3 " failed, " $4 " skipped"}'
exit $rc
