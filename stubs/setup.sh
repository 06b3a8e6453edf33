#!/bin/bash
# One setup step for MinimaxiBis on Debian (used by .ci/run and by the README's commands):
# installs what build, tests and start need, starts MariaDB on this machine, creates the
# databases `meteo` (the program's) and `meteo_test` (the tests') with the user minimaxi,
# loads the stand-in schema of `data`, registers MariaDB Connector/ODBC as "MyMariaDB"
# and builds the native stand-ins libkernel32.so and libshell32.so.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)

paquets="mono-complete xvfb xauth x11-utils mariadb-server mariadb-client odbc-mariadb unixodbc gcc tzdata"
manque=$(for p in $paquets; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$manque" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $manque >/dev/null
fi

if ! mariadb -e 'select 1' >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe >/dev/null 2>&1 &)
  for i in $(seq 60); do mariadb -e 'select 1' >/dev/null 2>&1 && break; sleep 1; done
fi
for base in meteo meteo_test; do
  mariadb -e "CREATE DATABASE IF NOT EXISTS $base;
    CREATE USER IF NOT EXISTS 'minimaxi'@'localhost' IDENTIFIED BY 'minimaxi';
    CREATE USER IF NOT EXISTS 'minimaxi'@'127.0.0.1' IDENTIFIED BY 'minimaxi';
    GRANT ALL ON $base.* TO 'minimaxi'@'localhost';
    GRANT ALL ON $base.* TO 'minimaxi'@'127.0.0.1';"
  mariadb "$base" < "$here/data.sql"
done

if ! odbcinst -q -d -n MyMariaDB >/dev/null 2>&1; then
  lib=$(dpkg -L odbc-mariadb | grep '/libmaodbc\.so$' | head -n 1)
  printf '[MyMariaDB]\nDescription=MariaDB Connector/ODBC\nDriver=%s\n' "$lib" > /tmp/mymariadb.ini
  odbcinst -i -d -f /tmp/mymariadb.ini >/dev/null
fi
# Mono's registry: the key SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers that Drivers() reads.
cle="/etc/mono/registry/LocalMachine/software/odbc/odbcinst.ini/odbc drivers"
if ! grep -qs '"MyMariaDB"' "$cle/values.xml"; then
  mkdir -p "$cle"
  echo '<values><value name="MyMariaDB" type="string">Installed</value></values>' > "$cle/values.xml"
fi

mkdir -p "$here/lib"
for dll in kernel32 shell32; do
  gcc -shared -fPIC -O2 -o "$here/lib/lib$dll.so" "$here/$dll.c"
done
