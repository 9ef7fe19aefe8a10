# Sourced by .ci/run: starts the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:1433 with a fresh data folder
# under /tmp (logins in stubs/SqlServer/settings.json: sa / StandIn#2026) and waits until the port answers.
SQLSERVER_TEST_DATA=$(mktemp -d /tmp/sqlserver-standin.XXXXXX)
export SQLSERVER_TEST_DATA
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port 1433 --data "$SQLSERVER_TEST_DATA" >/tmp/sqlserver-standin.log 2>&1 &
for _i in $(seq 1 120); do
  if (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then break; fi
  sleep 0.5
done
