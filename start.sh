#!/usr/bin/env bash
# Starts the program with PostgreSQL and the stand-ins (setup.sh); without a screen, under xvfb-run.
set -e
cd "$(dirname "$0")"
./setup.sh
export LANG=ja_JP.UTF-8 MONO_IOMAP=all
cd src/bin/Debug/net48
if [ -n "$DISPLAY" ]; then exec mono VB2008.exe; else exec xvfb-run -a mono VB2008.exe; fi
