#!/bin/bash
# xdotool: the ServicesImport tests pick a PBX in the running program's picker window with it. Idempotent.
set -e
command -v xdotool >/dev/null 2>&1 || { apt-get update -qq && apt-get install -y -qq xdotool >/dev/null; }
