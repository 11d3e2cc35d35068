#!/bin/sh
# Stand-in for the replication server talsavik.net: a MariaDB server from Debian's packages on
# port 3307 of this machine, with log-bin and server-id 1. It can run again without harm.
# Arguments: the customer names to set up (testkunde when none).
set -e
dir=/var/lib/talsavik
grep -q ' talsavik\.net' /etc/hosts || echo '127.0.0.1 talsavik.net' >> /etc/hosts
if ! mysqladmin --protocol=tcp -h 127.0.0.1 -P 3307 ping >/dev/null 2>&1; then
    [ -d $dir/mysql ] || mysql_install_db --no-defaults --user=root --datadir=$dir >/dev/null
    mysqld --no-defaults --user=root --datadir=$dir --port=3307 --socket=$dir/talsavik.sock \
        --log-bin=talsavik-bin --server-id=1 >>$dir/talsavik.err 2>&1 &
    for i in $(seq 60); do
        mysqladmin --protocol=tcp -h 127.0.0.1 -P 3307 ping >/dev/null 2>&1 && break
        sleep 1
    done
fi
# root logs in over TCP with the password of GetTalsavikConnString; anonymous accounts would
# shadow the customers' logins from localhost.
sql="ALTER USER root@localhost IDENTIFIED VIA unix_socket OR mysql_native_password USING PASSWORD('YOUR_PASSWORD');
DELETE FROM mysql.global_priv WHERE User = ''; FLUSH PRIVILEGES;"
for name in ${@:-testkunde}; do
    sql="$sql
CREATE DATABASE IF NOT EXISTS intrasell_daten_$name;
CREATE USER IF NOT EXISTS '$name'@'%' IDENTIFIED BY '${name}xxx';
GRANT ALL ON intrasell_daten_$name.* TO '$name'@'%';
GRANT BINLOG MONITOR, REPLICATION SLAVE, BINLOG REPLAY ON *.* TO '$name'@'%';"
done
echo "$sql" | mysql -S $dir/talsavik.sock -u root
