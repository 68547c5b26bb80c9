#!/bin/bash
# Installs what this machine lacks to build and test the project (Debian 12): Mono with WinForms and the netstandard
# facades, Xvfb, a CJK font for the Chinese UI text, gcc for the native stand-ins in stubs/, ImageMagick for screenshots.
# The .NET SDK (dotnet) is taken as given. Idempotent.
set -euo pipefail
if ! command -v mono >/dev/null || [ ! -e /usr/lib/mono/4.5/Facades/netstandard.dll ] || ! command -v xvfb-run >/dev/null \
   || ! command -v gcc >/dev/null || [ ! -e /usr/share/fonts/truetype/wqy/wqy-microhei.ttc ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends \
    mono-devel libmono-system-windows-forms4.0-cil xvfb xauth imagemagick fonts-wqy-microhei gcc libc6-dev >/dev/null
fi
# Debian has no mono-basic: Mono's Microsoft.VisualBasic.dll comes with this machine image (not from apt)
[ -e /usr/lib/mono/gac/Microsoft.VisualBasic/10.0.0.0__b03f5f7f11d50a3a/Microsoft.VisualBasic.dll ] \
  || echo "WARNING: Mono's Microsoft.VisualBasic.dll is missing from /usr/lib/mono/gac: VB programs will not start" >&2
mono --version | head -1
