#!/bin/sh
# Brings up on this machine what the program talks to: MariaDB on 127.0.0.1 with TLS and the
# dailysales schema, and the web service's stand-in (stubs/webservice) on PHP's built-in server.
# Then puts the server's certificate as ca-cert.pem, and a settings.ini where none is yet,
# beside the exe in each folder given as an argument. Needs root for the MariaDB service.
set -e
cd "$(dirname "$0")"
DB_HOST=127.0.0.1 DB_USER=dailysales DB_PASSWORD=dailysales WEB_PORT=8765
CERTS=/etc/mysql/dailysales
export DB_HOST DB_USER DB_PASSWORD

if [ ! -f $CERTS/server-cert.pem ]; then
    mkdir -p $CERTS
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=$DB_HOST" \
        -keyout $CERTS/server-key.pem -out $CERTS/server-cert.pem 2>/dev/null
    chown -R mysql:mysql $CERTS
fi
if [ ! -f /etc/mysql/mariadb.conf.d/90-dailysales.cnf ]; then
    printf '[mysqld]\nbind-address = %s\nssl_cert = %s\nssl_key = %s\n' \
        $DB_HOST $CERTS/server-cert.pem $CERTS/server-key.pem > /etc/mysql/mariadb.conf.d/90-dailysales.cnf
    service mariadb stop >/dev/null 2>&1 || true
fi
mariadb-admin ping >/dev/null 2>&1 || service mariadb start >/dev/null
mariadb < src/dailysales.sql
mariadb -e "CREATE USER IF NOT EXISTS '$DB_USER'@'$DB_HOST' IDENTIFIED BY '$DB_PASSWORD';
            GRANT ALL ON dailysales.* TO '$DB_USER'@'$DB_HOST';"

if ! php -r "exit(@fsockopen('$DB_HOST', $WEB_PORT) ? 0 : 1);"; then
    setsid php -S $DB_HOST:$WEB_PORT -t stubs/webservice >/dev/null 2>&1 < /dev/null &
    sleep 1
fi

for dir in "$@"; do
    cp $CERTS/server-cert.pem "$dir/ca-cert.pem"
    [ -f "$dir/settings.ini" ] || cat > "$dir/settings.ini" <<INI
[Settings]
gbWebService=False
gsWebServicePath=http://$DB_HOST:$WEB_PORT/
gsMySQLDatabasePath=$DB_HOST
gsMySQLDatabaseName=dailysales
gsMySQLDatabaseUser=$DB_USER
gsMySQLDatabasePassword=$DB_PASSWORD
INI
done
