#!/bin/bash
# Starts the SQL Server stand-in in the background unless something already listens on its port.
# Usage: stubs/SqlServer/start.sh [port (14330)] [data folder (~/.armory/sqlserver)]
# The main database Armory (<data folder>/Armory.db) is created from 003_Armory/src/Schema/Armory.sql at the
# first login that names it. Connection string for Setup: Data Source=127.0.0.1,<port>;Initial Catalog=Armory;User ID=sa;Password=<any>
here=$(cd "$(dirname "$0")" && pwd)
port=${1:-14330}
data=${2:-$HOME/.armory/sqlserver}
up() { (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; }
if up; then echo "SQL Server stand-in already listening on 127.0.0.1:$port"; exit 0; fi
mkdir -p "$data"
nohup mono "$here/bin/Debug/SqlServer.exe" "$port" "$data" "$here/../../003_Armory/src/Schema/Armory.sql" >>"$data/server.log" 2>&1 &
for i in $(seq 50); do up && { echo "SQL Server stand-in listening on 127.0.0.1:$port (pid $!, log $data/server.log)"; exit 0; }; sleep 0.2; done
echo "SQL Server stand-in did not start; see $data/server.log" >&2; exit 1
