# Sourced by ci/test.sh and ci/example.sh: starts a private MariaDB on 127.0.0.1 (own data dir,
# event scheduler on, port $FALCON_DB_PORT or 33306), creates the user falcon@'%', loads database/
# and exports FALCON_TEST_CONNECTION; the server is stopped when the calling script exits.
WORK=$(mktemp -d /tmp/falcon-db.XXXXXX)
PORT=${FALCON_DB_PORT:-33306}
SOCK=$WORK/sock

mariadb-install-db --user=root --datadir="$WORK/data" --auth-root-authentication-method=normal >"$WORK/install.log" 2>&1
mariadbd --user=root --datadir="$WORK/data" --socket="$SOCK" --port="$PORT" --bind-address=127.0.0.1 \
  --event-scheduler=ON --skip-name-resolve --log-error="$WORK/error.log" &
DB_PID=$!
trap 'kill "$DB_PID" 2>/dev/null; wait "$DB_PID" 2>/dev/null; rm -rf "$WORK"' EXIT
for _ in $(seq 1 60); do
  mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break
  sleep 1
done

mariadb --socket="$SOCK" -uroot <<SQL
DELETE FROM mysql.global_priv WHERE User = '';
FLUSH PRIVILEGES;
CREATE USER 'falcon'@'%' IDENTIFIED BY 'falcon';
GRANT ALL PRIVILEGES ON *.* TO 'falcon'@'%' WITH GRANT OPTION;
SQL
for f in database/*.sql; do
  mariadb --socket="$SOCK" -uroot < "$f"
done

export FALCON_TEST_CONNECTION="Server=127.0.0.1;Port=$PORT;Database=falcon;Uid=falcon;Pwd=falcon"
