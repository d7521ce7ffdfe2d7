#!/bin/bash
# Builds the test projects under tests/, starts the site when it does not answer (the tests use its
# PostgreSQL and pages), runs every test assembly under Mono with xunit.console and prints the closing
# line "N passed, N failed" counted from xunit's XML results. Fails when a test fails or none ran.
# Usage: scripts/test.sh [xunit.console options, e.g. -method "*DbSelector*"]
set -uo pipefail

ROOT=$(cd "$(dirname "$0")/.." && pwd)
OUT=$ROOT/out
RES=$OUT/test-results
export MONO_IOMAP=all

if ! curl -s -o /dev/null -m 5 http://127.0.0.1:8080/; then
  "$ROOT/scripts/start.sh" || exit 1
fi

rc=0
PROJECTS=$(ls "$ROOT"/tests/*/*.vbproj "$ROOT"/tests/*/*.csproj 2>/dev/null)
for p in $PROJECTS; do
  dotnet build "$p" -nologo -v q -clp:"ErrorsOnly;NoSummary" || rc=1
done
[ $rc = 0 ] || { echo "0 passed, 1 failed"; echo "test build failed" >&2; exit 1; }

RUNNER=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe 2>/dev/null | head -1)
[ -n "$RUNNER" ] || { echo "xunit.console.exe not found (dotnet restore tests/…)" >&2; exit 1; }

# Each test assembly runs from its own copy of the site, with the test build as its bin/: the
# framework finds its root (xmldata/, Language/, common/tmp/) above the folder of Belneren.Web.dll.
rm -rf "$RES" "$OUT/tests"; mkdir -p "$RES"
crashed=0
for p in $PROJECTS; do
  name=$(basename "$p" | sed -E 's/\.(vb|cs)proj$//')
  bin=$(dirname "$p")/bin/Debug/net48
  [ -f "$bin/$name.dll" ] || continue
  echo "== $name"
  root=$OUT/tests/$name
  mkdir -p "$root"
  (cd "$OUT/site" && tar --exclude=./bin -cf - .) | (cd "$root" && tar -xf -)
  cp -r "$bin" "$root/bin"
  # one process per test folder (= namespace Belneren.Tests.<folder>): once a test hosts the site in
  # its process, Mono's System.Web takes over the configuration and AppSettings read empty for the rest
  for ns in $(cd "$(dirname "$p")" && ls -d */ | tr -d / | grep -vxE 'bin|obj'); do
    # Mono may hang for good when it unloads the tests' AppDomain after the last test (its timer thread
    # aborted in mid-sort), or crash there, before xunit writes the results: such a run is stopped and
    # run again, three tries in all
    for try in 1 2 3; do
      (cd "$root/bin" && timeout 300 mono "$RUNNER" "$root/bin/$name.dll" -noshadow -nologo -parallel none -namespace "Belneren.Tests.$ns" -xml "$RES/$name.$ns.xml" "$@")
      [ -f "$RES/$name.$ns.xml" ] && break
    done
    # a runner that died wrote no results: that folder counts as one failure
    [ -f "$RES/$name.$ns.xml" ] || { echo "$name.$ns: no results" >&2; crashed=$((crashed + 1)); }
  done
done

# xunit's XML: one <assembly … total= passed= failed= skipped= errors=> per test assembly.
passed=0; failed=0; skipped=0; errors=0
for x in "$RES"/*.xml; do
  [ -f "$x" ] || continue
  while read -r line; do
    v() { echo "$line" | grep -oE " $1=\"[0-9]+\"" | grep -oE '[0-9]+' || echo 0; }
    passed=$((passed + $(v passed))); failed=$((failed + $(v failed)))
    skipped=$((skipped + $(v skipped))); errors=$((errors + $(v errors)))
  done < <(grep -oE '<assembly [^>]*>' "$x")
done
failed=$((failed + errors + crashed))
if [ $skipped -gt 0 ]; then echo "$passed passed, $failed failed, $skipped skipped"; else echo "$passed passed, $failed failed"; fi
[ $failed = 0 ] && [ $passed -gt 0 ]
