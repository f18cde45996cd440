#!/usr/bin/env bash
# Starts what milaVia needs on this machine: MariaDB on 127.0.0.1:3306 with the user and the
# databases the code names, and the SQL Server stand-in (stubs/MssqlServer).
set -euo pipefail
cd "$(dirname "$0")/.."

# The server settings of the Windows MySQL the program was written for: table and database names
# without regard to case, and no strict mode (the conversions store '' into numeric columns).
cnf=/etc/mysql/mariadb.conf.d/90-milavia.cnf
want=$'[mysqld]\nlower_case_table_names = 1\nsql_mode = NO_ENGINE_SUBSTITUTION'
if [ "$(cat "$cnf" 2>/dev/null)" != "$want" ]; then
  printf '%s\n' "$want" > "$cnf"
  if mysqladmin ping >/dev/null 2>&1; then mysqladmin shutdown; sleep 2; fi
fi

if ! mysqladmin ping >/dev/null 2>&1; then
  if command -v service >/dev/null && [ -x /etc/init.d/mariadb ]; then
    service mariadb start >/dev/null
  else
    (mysqld_safe >/dev/null 2>&1 &)
  fi
  for i in $(seq 1 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
fi

# The user and password that clsConnection.Connect gives; the databases that SuClient.ini and the screens name.
mysql -uroot <<'SQL'
CREATE USER IF NOT EXISTS 'csuser'@'localhost' IDENTIFIED BY '<DB_PASSWORD>';
CREATE USER IF NOT EXISTS 'csuser'@'127.0.0.1' IDENTIFIED BY '<DB_PASSWORD>';
GRANT ALL PRIVILEGES ON *.* TO 'csuser'@'localhost' WITH GRANT OPTION;
GRANT ALL PRIVILEGES ON *.* TO 'csuser'@'127.0.0.1' WITH GRANT OPTION;
CREATE DATABASE IF NOT EXISTS milavia;
CREATE DATABASE IF NOT EXISTS test;
CREATE DATABASE IF NOT EXISTS emr;
CREATE DATABASE IF NOT EXISTS jinryo01;
CREATE DATABASE IF NOT EXISTS hjinryo01;
CREATE DATABASE IF NOT EXISTS jinryo02;
CREATE DATABASE IF NOT EXISTS hjinryo02;
-- screen 2's Oracle source (stubs/OracleClient): the login and SID that the screen offers
CREATE USER IF NOT EXISTS 'orahan'@'localhost' IDENTIFIED BY 'YOUR_DB_PASSWORD';
CREATE DATABASE IF NOT EXISTS ORAHAN;
GRANT ALL PRIVILEGES ON ORAHAN.* TO 'orahan'@'localhost';
FLUSH PRIVILEGES;
SQL

# The SQL Server stand-in (stubs/MssqlServer) on 127.0.0.1:1433, where the screens' server box
# (SuClient.ini [0002] 101, localhost) points: built when its sources changed, started in the
# background, and reused while the port answers; one that this script started is stopped and
# started again after a rebuild.
mssql_dir=stubs/MssqlServer
mssql_exe=$mssql_dir/bin/Debug/net48/MssqlServer.exe
mssql_pid=$mssql_dir/bin/MssqlServer.pid
mssql_answers() { (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; }
if ! out=$(dotnet build "$mssql_dir/MssqlServer.vbproj" -nologo -v q 2>&1); then echo "$out"; exit 1; fi
if [ -f "$mssql_pid" ] && [ "$mssql_exe" -nt "$mssql_pid" ] && kill -0 "$(cat "$mssql_pid")" 2>/dev/null; then
  kill "$(cat "$mssql_pid")"
  for i in $(seq 1 40); do mssql_answers || break; sleep 0.25; done
fi
if ! mssql_answers; then
  nohup mono "$mssql_exe" 1433 >"$mssql_dir/bin/MssqlServer.log" 2>&1 &
  echo $! >"$mssql_pid"
  for i in $(seq 1 120); do mssql_answers && break; sleep 0.25; done
  mssql_answers || { echo "The SQL Server stand-in did not start: $mssql_dir/bin/MssqlServer.log"; exit 1; }
fi
