#!/usr/bin/env bash
# Builds the whole suite and runs its NUnit tests under Mono and Xvfb.
# Tests listed in .ci/excluded-tests.txt (each with its reason) are left out of the run.
# Closes with a line "N passed, N failed"; exits non-zero on a build error or any failure.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all

dotnet build IxneLia.sln -nologo -v q

ASSEMBLIES=(
  001_IxneLiaSharedCode2/src/bin/Debug/IxneLia.SharedCode2.dll
  004_IxneLiaWordController2/src/bin/Debug/IxneLia.WordController2.dll
  005_IxneLiaSharedCodeCS/src/bin/Debug/IxneLia.SharedCodeCS.dll
  002_SlingshotCatalogViewer/src/bin/Debug/SlingshotCatalogViewer.exe
  003_EncodedPasswordGenerator/src/bin/Debug/EncodedPasswordGenerator.exe
  006_SlingshotSvc/src/bin/Debug/SlingshotSvc.exe
)
RUNNER=$(ls -d ~/.nuget/packages/nunit.runners/2.6.4/tools)/nunit-console.exe
OUT=.ci/out
mkdir -p "$OUT"

mcs -nologo -out:"$OUT/ListTests.exe" .ci/ListTests.cs
mono "$OUT/ListTests.exe" "${ASSEMBLIES[@]}" | sort -u > "$OUT/all-tests.txt"
# An excluded line names a fixture or a test; the rest of the line after '#' is its reason.
sed -e 's/#.*//' -e 's/[[:space:]]*$//' -e '/^$/d' .ci/excluded-tests.txt > "$OUT/excluded.txt"
awk 'NR==FNR { ex[$0]; next } { t = $0; for (e in ex) if (t == e || index(t, e ".") == 1) next; print }' \
  "$OUT/excluded.txt" "$OUT/all-tests.txt" > "$OUT/runlist.txt"

# The transcription server stand-in (two nodes) for the tests that talk to the server.
mono stubs/TranscriptionServer/bin/Debug/TranscriptionServer.exe --port 8189 --port 8190 > "$OUT/transcription-server.log" 2>&1 &
SERVER=$!
trap 'kill $SERVER 2>/dev/null' EXIT
until (exec 3<>/dev/tcp/127.0.0.1/8189) 2>/dev/null; do sleep 0.2; done

set +e
# A test still running after two minutes fails rather than holding up the run.
timeout 3000 xvfb-run -a mono "$RUNNER" "${ASSEMBLIES[@]}" -nologo -domain=Multiple -timeout=120000 \
  -runlist="$OUT/runlist.txt" -result="$OUT/TestResult.xml" > "$OUT/nunit.log" 2>&1
set -e
grep -E "^(Tests run|[0-9]+\) )" "$OUT/nunit.log" || true

python3 - "$OUT/TestResult.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
cases = ET.parse(sys.argv[1]).getroot().iter("test-case")
passed = failed = 0
for c in cases:
    if c.get("executed") != "True":
        continue
    if c.get("success") == "True":
        passed += 1
    else:
        failed += 1
        print("FAILED:", c.get("name"))
print(f"{passed} passed, {failed} failed")
sys.exit(1 if failed or not passed else 0)
PY
