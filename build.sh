#!/usr/bin/env bash
# Builds every part and runs every test (the README's one command).
set -euo pipefail
cd "$(dirname "$0")"
dotnet test Hydrometric.sln
