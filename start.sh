#!/usr/bin/env bash
# Builds Servicios, starts the SQL Server stand-in on the port of ElriVo.xml (data kept in
# db/servicios.db, created from db/schema.sql and db/seed.sql on the first start) and runs the
# program under Mono. The stand-in stays up after the program ends, as a database server would (so
# Servicios › Cambiar de Empresa, which restarts the program, finds it): stop it with
# `pkill -f SqlServer.dll`.
set -e
cd "$(dirname "$0")"
dotnet build Servicios.sln -nologo -v q -clp:ErrorsOnly
dotnet build stubs/SqlServer/SqlServer.csproj -nologo -v q -clp:ErrorsOnly
PORT=$(sed -n 's/.*key="Puerto" value="\([0-9]*\)".*/\1/p' Servicios/bin/Debug/ElriVo.xml)
if ! (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; then
  dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll $PORT db/servicios.db db/schema.sql db/seed.sql &
  until (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; do kill -0 $!; sleep 0.5; done
fi
MONO_IOMAP=all mono Servicios/bin/Debug/Servicios.exe
