#!/usr/bin/env bash
# Starts MT0910 on the current display: installs what is missing, starts a local PostgreSQL with
# the schema (database mt0910 on 127.0.0.1:5432, as src/INI/初期設定.xml says) when none answers,
# builds, and runs the program under Mono with the arguments given.
set -u
root="$(cd "$(dirname "$0")" && pwd)"
bash "$root/install-deps.sh" || exit 1
if ! pg_isready -q -h 127.0.0.1 -p 5432; then
  pg=/var/tmp/mt0910-pg
  if [ ! -d "$pg/data" ]; then
    install -d -o postgres "$pg"
    runuser -u postgres -- /usr/lib/postgresql/15/bin/initdb -D "$pg/data" -U postgres -A trust -E UTF8 --locale=C.UTF-8 >/dev/null
  fi
  runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$pg/data" -l "$pg/log" -w \
    -o "-p 5432 -k $pg -c listen_addresses=127.0.0.1" start >/dev/null || exit 1
fi
if ! psql -h 127.0.0.1 -U postgres -lqt | cut -d'|' -f1 | grep -qw mt0910; then
  createdb -h 127.0.0.1 -U postgres mt0910 && psql -q -h 127.0.0.1 -U postgres -d mt0910 -f "$root/src/sql/schema.sql"
fi
dotnet build "$root/src/MT0910.vbproj" -nologo -v q || exit 1
cd "$root/src/bin/Debug/net48" && MONO_IOMAP=all exec mono MT0910.exe "$@"
