#!/bin/bash
# Builds the sign-in stand-in's code-behind into stubs/KLKYO/bin/KLKYO.dll (run by scripts/build).
set -e
dotnet build "$(dirname "$0")/KLKYO.vbproj" -c Release -nologo -v q -clp:ErrorsOnly
