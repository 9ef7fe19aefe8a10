#!/bin/bash
# Sets up the vbnc stand-in (stubs/vbnc): Mono's VBCodeProvider (used by 017_QuataRoServicesImport to compile its
# import scripts) runs "vbnc" from PATH. Builds the stand-in, which fetches the Roslyn compiler package from NuGet,
# and puts a vbnc launcher in /usr/local/bin that names the package folder resolved here, so that the compiler is
# found whatever the HOME of the user who runs it. Idempotent.
set -e
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/../.." && pwd)"
dotnet build "$ROOT/stubs/vbnc/vbnc.csproj" -nologo -v q
PACKAGES="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: *//')"
printf '#!/bin/sh\nNUGET_PACKAGES="%s" exec mono "%s/stubs/vbnc/bin/Debug/vbnc.exe" "$@"\n' "${PACKAGES%/}" "$ROOT" > /usr/local/bin/vbnc
chmod +x /usr/local/bin/vbnc
