# Set-up shared by test.sh and start.sh (sourced): installs what is missing with apt-get and starts
# PostgreSQL with the procedure of stubs/udp.sql loaded in database udp, owned by role udp.
cd "$(dirname "${BASH_SOURCE[0]}")"
[ "$(id -u)" = 0 ] || SUDO=sudo
missing=
for package in mono-devel xvfb xauth postgresql; do
    dpkg -s $package >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    $SUDO apt-get update -q
    $SUDO env DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
as_postgres() { if [ -z "$SUDO" ]; then runuser -u postgres -- "$@"; else sudo -u postgres "$@"; fi; }
# A lock left by a server that no longer answers (an earlier boot) would stop the start.
as_postgres pg_isready -q || [ $? != 2 ] || $SUDO rm -f /var/run/postgresql/.s.PGSQL.*
$SUDO service postgresql start
until as_postgres pg_isready -q; do sleep 1; done
as_postgres psql -q -c "DO \$\$ BEGIN CREATE ROLE udp LOGIN PASSWORD 'udp'; EXCEPTION WHEN duplicate_object THEN END \$\$"
as_postgres psql -lqt | grep -qw udp || as_postgres createdb -O udp udp
PGPASSWORD=udp PGOPTIONS=--client-min-messages=warning psql -q -h localhost -U udp -d udp -f stubs/udp.sql
