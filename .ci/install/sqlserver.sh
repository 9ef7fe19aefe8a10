#!/bin/bash
# Builds the SQL Server stand-in (stubs/SqlServer, net10.0 with Microsoft.Data.Sqlite); .ci/services/sqlserver.sh starts it.
set -e
cd "$(dirname "$0")/../.."
dotnet build stubs/SqlServer/SqlServer.csproj -nologo -v q
