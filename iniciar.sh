#!/bin/sh
# Arranca o stand-in do SQL Server (stubs/SqlServer) e depois o Teste; pára o stand-in quando o
# Teste fecha. Corre com um display X (DISPLAY), por exemplo: xvfb-run ./iniciar.sh
set -e
cd "$(dirname "$0")"
dotnet build 001_Teste/src/Teste.vbproj
dotnet build stubs/SqlServer/SqlServer.vbproj
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe --dados stubs/SqlServer/dados --utilizador sa --password DataGate1 &
SERVIDOR=$!
trap 'kill $SERVIDOR' EXIT
MONO_IOMAP=all mono 001_Teste/src/bin/Debug/net48/Teste.exe
