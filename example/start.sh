#!/usr/bin/env bash
# Builds and starts the example the way the accounting program opens the print dialog:
#   bash example/start.sh ID [ID ...]        print preview of invoices
#   bash example/start.sh print ID [ID ...]  print them at once to the default printer
#   bash example/start.sh design TYPE [2]    print-layout designer of an invoice type
# The database (SQLite, through the SQL Server stand-in) is made from src/Schema.sql when missing.
set -e
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/FactorPrintExample.vbproj" -v q -nologo >/dev/null
cd "$here/bin/Debug/net48"
[ -f factor.db ] || sqlite3 factor.db < Schema.sql
bash "$here/pdf-printer.sh" || echo "No PDF printer: printing will not work." >&2
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
    exec mono FactorPrintExample.exe "$@"
fi
exec xvfb-run -a -s "-screen 0 1280x1024x24 -dpi 96" mono FactorPrintExample.exe "$@"
