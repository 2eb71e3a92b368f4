#!/bin/bash
# Installs what is missing (Debian packages, NuGet restore), builds the game and runs its tests.
set -euo pipefail
cd "$(dirname "$0")"

packages="mono-devel libtaoframework-sdl1.2-cil libsdl1.2debian libsdl-image1.2 libsdl-ttf2.0-0
  libsdl-mixer1.2 libsdl-gfx1.2-5 fonts-tuffy libnunit-framework2.6.3-cil nunit-console"
if ! dpkg -s $packages > /dev/null 2>&1; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends $packages
fi

dotnet build AtomicFury.Tests/AtomicFuryTests.vbproj

# The game opens its images, sounds and font relative to the working directory.
cd AtomicFury.Tests/bin/Debug/net48
status=0
SDL_AUDIODRIVER=dummy nunit-console -nologo AtomicFuryTests.dll || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse('TestResult.xml').getroot()
failed = int(r.get('failures')) + int(r.get('errors'))
print(f"{int(r.get('total')) - failed} passed, {failed} failed")
PY
exit $status
