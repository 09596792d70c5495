#!/usr/bin/env bash
# Lays the stand-in of the host program's data folder where MlsExport reads it on this machine.
# CommonDocuments is "" under Mono and MONO_IOMAP=all turns "\" into "/", so the folder that
# fMain_Load names lies at the file-system root. mls_data.mdb is made anew from mls_data.sql.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
folder=$(sed -n 's/.*sCommPath &= "\(.*\)"/\1/p' "$here/../../src/fMain.vb" | tr '\\' '/')
mkdir -p "$folder"
cp "$here"/*.dll "$folder"
rm -f "$folder/mls_data.mdb"
sqlite3 "$folder/mls_data.mdb" < "$here/mls_data.sql"
echo "laid in $folder"
