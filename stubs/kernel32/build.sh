#!/bin/bash
# Builds the kernel32 stand-in (kernel32.c) into libkernel32.so here; EXESQL.vbproj copies it
# beside EXESQL.exe, where Mono finds it for Declare ... Lib "kernel32".
set -e
cd "$(dirname "$0")"
gcc -shared -fPIC -O2 -Wall -o libkernel32.so kernel32.c
