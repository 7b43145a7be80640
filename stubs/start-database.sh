#!/usr/bin/env bash
# Stand-in for SQL Server: starts PostgreSQL on this machine (localhost:5432) and sets it up the way the
# program expects to find its servers. The user guardata (password guardata) owns the databases:
#   master    empty, stands for SQL Server's own master database (Verificar conexión connects to it)
#   guardata  the system database of project 1 in Projects.sys: the host program's tables below and
#             Guardata's tables (ZalmeRel/Schema/Guardata.sql)
#   pruebas   the same for project 2, which the tests use
#   externa   an external system's database with sample comprobantes views
# Safe to run again: a running server and existing databases are kept.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
PGDATA=${EVTETOR_PGDATA:-/tmp/evtetor-pgdata}
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if ! "$PGBIN/pg_isready" -q -h localhost -p 5432; then
  if [ ! -s "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA"; [ "$(id -u)" = 0 ] && chown postgres "$PGDATA"
    as_pg "$PGBIN/initdb" -D "$PGDATA" -U postgres --auth-local=trust --auth-host=scram-sha-256 >/dev/null
  fi
  # Lock files left by a server that was killed (its PID may belong to another process by now).
  pgrep -x postgres >/dev/null || rm -f "$PGDATA/postmaster.pid" /tmp/.s.PGSQL.5432.lock
  as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGDATA/server.log" -w -o "-p 5432 -k /tmp -c listen_addresses=localhost" start >/dev/null
fi

psql_as() { psql -X -q -v ON_ERROR_STOP=1 -h /tmp -U "$1" -d "$2"; }
exists() { [ "$(psql -X -tA -h /tmp -U postgres -d "${2:-postgres}" -c "$1")" = 1 ]; }

exists "select 1 from pg_roles where rolname = 'guardata'" ||
  psql_as postgres postgres <<< "create role guardata login createdb password 'guardata';"
# SQL Server's datetime, for the project's schema scripts; new databases copy it from template1.
exists "select 1 from pg_type where typname = 'datetime'" template1 ||
  psql_as postgres template1 <<< "create domain datetime as timestamp(3);"

for db in master guardata pruebas externa; do
  exists "select 1 from pg_database where datname = '$db'" && continue
  psql_as postgres postgres <<< "create database $db owner guardata;"
  case $db in
  guardata|pruebas)
    # The host program's tables that its stand-ins read: the books, the company book, the general
    # configuration of the invoicing satellite and the subsets.
    psql_as guardata $db <<'SQL'
create table Books (Id int not null primary key, Name varchar(100) not null);
insert into Books values (1, 'eFact_CompanyInfo');
create table eFact_CompanyInfo (Rfc varchar(13) not null);
insert into eFact_CompanyInfo values ('EKU9003173C9');
create table GeneralConfig (TipoFecha varchar(50) not null);
insert into GeneralConfig values ('Fecha de Timbrado');
create table SubSets (Id int not null primary key, Name varchar(100) not null);
SQL
    psql_as guardata $db < "$here/../ZalmeRel/Schema/Guardata.sql" ;;
  externa)
    psql_as guardata externa <<'SQL'
create table comprobantes (
  Version varchar(5), TipoComprobante varchar(20), Folio varchar(40), Serie varchar(25), UUID varchar(36),
  Origen varchar(30), FechaTimbrado datetime, FechaAlta datetime, RazonSocialEmisor varchar(200),
  RazonSocialReceptor varchar(200), RFCEmisor varchar(13), RFCReceptor varchar(13), FechaFacturacion datetime,
  FormaDePago varchar(50), MetodoDePago varchar(50), Moneda varchar(5), TipoDeCambio decimal(18,6),
  Subtotal decimal(18,2), Iva decimal(18,2), Total decimal(18,2), Cancelado varchar(5), ClaveNomina varchar(20),
  TipoNomina varchar(20), PeriodicidadPago varchar(20), UsoCFDI varchar(5),
  Observaciones01 varchar(200), Observaciones02 varchar(200), Observaciones03 varchar(200), Observaciones04 varchar(200),
  Observaciones05 varchar(200), Observaciones06 varchar(200), Observaciones07 varchar(200), Observaciones08 varchar(200),
  Observaciones09 varchar(200), Observaciones10 varchar(200),
  ExtraNumerico01 decimal(18,2), ExtraNumerico02 decimal(18,2), ExtraNumerico03 decimal(18,2), ExtraNumerico04 decimal(18,2),
  ExtraNumerico05 decimal(18,2), ExtraNumerico06 decimal(18,2), ExtraNumerico07 decimal(18,2), ExtraNumerico08 decimal(18,2),
  ExtraNumerico09 decimal(18,2), ExtraNumerico10 decimal(18,2));
insert into comprobantes (Version, TipoComprobante, Folio, Serie, UUID, Origen, FechaTimbrado, FechaAlta, RazonSocialEmisor,
  RazonSocialReceptor, RFCEmisor, RFCReceptor, FechaFacturacion, FormaDePago, MetodoDePago, Moneda, TipoDeCambio, Subtotal,
  Iva, Total, UsoCFDI)
select '4.0', t, 'F' || n, 'A', 'A0000000-0000-4000-8000-00000000000' || n, o, current_date - d, current_date - d, e, r, e, r,
  current_date - d, '03', 'PUE', 'MXN', 1, 100 * n, 16 * n, 116 * n, 'G03'
from (values (1, 'I', 'Clientes', 'EKU9003173C9', 'XAXX010101000', 2), (2, 'I', 'Proveedores', 'AAA010101AAA', 'EKU9003173C9', 4),
  (3, 'P', 'Pagos', 'EKU9003173C9', 'XAXX010101000', 4), (4, 'I', 'Clientes', 'AAA010101AAA', 'XAXX010101000', 4))
  as v (n, t, o, e, r, d);
create view vw_clientes as select * from comprobantes where Origen <> 'Proveedores';
create view vw_proveedores as select * from comprobantes where Origen = 'Proveedores';
SQL
    ;;
  esac
done
echo "database stand-in ready on localhost:5432 (user guardata, password guardata)"
