#!/usr/bin/env bash
# Stand-in Mojikyo fonts: the Mojikyo TrueType fonts cannot be had here, so this installs, for the
# current user, copies of Debian's IPA Mincho (fonts-ipafont-mincho) whose name records alone are
# changed to the families "Mojikyo M101" ... "Mojikyo M121", then refreshes the font cache.
set -euo pipefail
dir="${XDG_DATA_HOME:-$HOME/.local/share}/fonts/mojikyo-stand-in"
mkdir -p "$dir"
/usr/bin/python3 - "$dir" <<'PY'
import os, sys
from fontTools.ttLib import TTFont
for n in range(101, 122):
    path = os.path.join(sys.argv[1], f"MojikyoM{n}.ttf")
    if os.path.exists(path):
        continue
    font = TTFont("/usr/share/fonts/opentype/ipafont-mincho/ipam.ttf", lazy=True)
    names = {1: f"Mojikyo M{n}", 3: f"Mojikyo M{n}", 4: f"Mojikyo M{n}", 6: f"MojikyoM{n}", 16: f"Mojikyo M{n}"}
    for record in font["name"].names:
        if record.nameID in names:
            record.string = names[record.nameID]
    font.save(path)
PY
fc-cache -f "$dir"
