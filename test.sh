#!/usr/bin/env bash
# Builds every part and runs all tests under Xvfb. Ends with the line "N passed, N failed";
# exits non-zero when the build or any test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build ZMaestro.slnx -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
rm -rf tests/results
xvfb-run -a dotnet test tests/ZMaestro.Tests --no-build -nologo \
  --logger "trx;LogFileName=results.trx" --results-directory tests/results
rc=$?
trx=tests/results/results.trx
passed=$(grep -o 'passed="[0-9]*"' "$trx" 2>/dev/null | head -1 | tr -dc 0-9)
failed=$(grep -o 'failed="[0-9]*"' "$trx" 2>/dev/null | head -1 | tr -dc 0-9)
echo "${passed:-0} passed, ${failed:-1} failed"
[ "$rc" = 0 ] && [ "${failed:-1}" = 0 ] && [ "${passed:-0}" != 0 ]
