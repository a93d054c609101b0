#!/usr/bin/env bash
# Builds the site, creates its SQLite database from the schema and the sample data in stubs/,
# and serves it at http://127.0.0.1:8080/logins/loginadfrominvalidaccount.aspx until stopped.
set -eu
cd "$(dirname "$0")"
dotnet build src/App.vbproj
mkdir -p site/App_Data
rm -f site/App_Data/site.db
cat src/schema.sql stubs/sample.sql | sqlite3 site/App_Data/site.db
cp stubs/directory.txt site/App_Data/
exec bash serve.sh site 8080
