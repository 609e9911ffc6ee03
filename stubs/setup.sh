#!/usr/bin/env bash
# Makes a fresh Debian machine ready for MT1284 and its tests; safe to run twice.
# Installs Mono, Xvfb, libgdiplus, a Japanese font, CUPS with cups-pdf; starts PostgreSQL
# (schema src/DB/ and the sample rows stubs/sample.sql) and the CUPS queue PDF.
set -e
cd "$(dirname "$0")/.."
pkgs="mono-complete xvfb xauth libgdiplus fonts-ipafont-gothic cups printer-driver-cups-pdf postgresql"
if ! dpkg -s $pkgs >/dev/null 2>&1; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $pkgs
fi
pg_ctlcluster 15 main start 2>/dev/null || true
for i in $(seq 30); do pg_isready -q -h 127.0.0.1 && break; sleep 1; done
su postgres -c "psql -qc \"DO \\\$\\\$BEGIN IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname='nns_mate') THEN CREATE ROLE nns_mate LOGIN PASSWORD 'nns_mate'; END IF; END\\\$\\\$\""
su postgres -c "psql -qc 'DROP DATABASE IF EXISTS mate'"
su postgres -c "psql -qc 'CREATE DATABASE mate OWNER nns_mate'"
for f in src/DB/*.sql stubs/sample.sql; do
  PGPASSWORD=nns_mate psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U nns_mate -d mate -f "$f"
done
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
for i in $(seq 30); do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
