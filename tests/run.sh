#!/usr/bin/env bash
# Installs what the tests need (Mono, Xvfb, a certificate Mono trusts for the update server on
# 127.0.0.1), builds WelneVel with its stand-ins and tests, and runs the tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v xdotool >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete ca-certificates-mono xvfb xauth openssl xdotool
fi
# The update server's certificate (for 127.0.0.1), made once per machine and trusted by Mono.
keys=/usr/local/share/welnevel-hub
if [ ! -f $keys/hub.pfx ]; then
    mkdir -p $keys
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=127.0.0.1" \
        -addext "subjectAltName=IP:127.0.0.1,DNS:127.0.0.1,DNS:localhost" -keyout $keys/hub.key -out $keys/hub.crt 2>/dev/null
    openssl pkcs12 -export -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 -in $keys/hub.crt -inkey $keys/hub.key -out $keys/hub.pfx -passout pass:
    cp $keys/hub.crt /usr/local/share/ca-certificates/welnevel-hub.crt
    update-ca-certificates >/dev/null
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi
cp $keys/hub.pfx tests/WelneVel.Tests/dati/hub.pfx
dotnet build tests/WelneVel.Tests -c Release -v q -nologo -clp:ErrorsOnly
out=tests/WelneVel.Tests/bin/Release/net48
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: *//')
runner=$(find "$packages/nunit.consolerunner" -name nunit3-console.exe | head -n 1)
set +e
for try in 1 2 3; do
    ( cd "$out" && MONO_IOMAP=all xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" WelneVel.Tests.dll --inprocess --result=TestResult.xml "$@" ) 2>&1 | tee /tmp/welnevel-tests.log
    rc=${PIPESTATUS[0]}
    # Mono now and then crashes natively while starting X11 before any test ran: run again then.
    grep -q "Test Count:" /tmp/welnevel-tests.log && break
done
set -e
summary=$(grep -m1 "Test Count:" /tmp/welnevel-tests.log || true)
passed=$(echo "$summary" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
failed=$(echo "$summary" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
echo "${passed:-0} passed, ${failed:-1} failed"
exit $rc
