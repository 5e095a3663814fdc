#!/usr/bin/env bash
# Installs what a new machine lacks (Debian's Mono with Windows Forms, SQLite, libgdiplus, Xvfb,
# the pt_BR locale, gcc), builds the program, the stand-ins and the tests, and runs the tests under
# Xvfb in pt-BR. Arguments are handed to the test runner (a part of a test's name).
set -euo pipefail
cd "$(dirname "$0")"
pacotes="mono-runtime libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-sqlite4.0-cil libmono-system-data-datasetextensions4.0-cil libgdiplus xvfb xauth locales sqlite3 gcc"
if ! dpkg -s $pacotes >/dev/null 2>&1; then
  apt-get update -q >/dev/null
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $pacotes >/dev/null 2>&1
fi
if ! locale -a | grep -qi '^pt_BR.utf8$'; then
  sed -i 's/^# *pt_BR.UTF-8/pt_BR.UTF-8/' /etc/locale.gen && locale-gen >/dev/null
fi
dotnet build RepIDX.Tests.vbproj -nologo -v q -clp:ErrorsOnly
cd bin/Debug
LANG=pt_BR.UTF-8 MONO_IOMAP=all xvfb-run -a mono RepIDX.Tests.exe "$@"
