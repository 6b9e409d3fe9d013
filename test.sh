#!/usr/bin/env bash
# Builds everything, then runs both test suites: the VB part's under Mono in Xvfb, with the licence
# service stand-in listening on 127.0.0.1:5080, and the C# part's with dotnet test.
set -u
cd "$(dirname "$0")"
for project in src/App.vbproj stubs/LicenseService examples/vb tests/App.Tests cs examples/cs; do
    dotnet build "$project" -nologo -v q || exit 1
done

mono stubs/LicenseService/bin/Debug/net48/LicenseService.exe 5080 > /dev/null &
stub=$!
trap 'kill $stub 2> /dev/null' EXIT
for i in $(seq 50); do (: > /dev/tcp/127.0.0.1/5080) 2> /dev/null && break; sleep 0.2; done

xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/App.Tests/bin/Debug/net48/App.Tests.dll
vb=$?
dotnet test tests/Validation.Tests -nologo
cs=$?
exit $(( vb || cs ))
