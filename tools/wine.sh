#!/usr/bin/env bash
# Publish a .NET (WPF) project for Windows and run its .exe under Wine, in Xvfb when no DISPLAY.
#   bash tools/wine.sh PROJECT_FILE [ARGS...]
# Env: WINEPREFIX (default ~/.wine-hrename), WINE_OUT (default /tmp/wine-out/<project name>).
# Exits with the program's exit code.
set -euo pipefail
[ $# -ge 1 ] && [ -f "$1" ] || { echo "usage: $0 PROJECT_FILE [ARGS...]" >&2; exit 2; }
proj=$(realpath "$1"); shift
name=$(basename "${proj%.*}")
out=${WINE_OUT:-/tmp/wine-out/$name}
export WINEPREFIX=${WINEPREFIX:-${HOME:-/root}/.wine-hrename} WINEARCH=win64 WINEDEBUG=-all
# .NET's W^X double mapping breaks under Wine: finalizing dynamic methods crashes the runtime.
export DOTNET_EnableWriteXorExecute=0
# A pool thread that made a WPF image owns a message window; Wine runs its window procedure when the
# idle thread retires (after 20 s), after .NET has let go of the thread: the runtime aborts. Keep them.
export DOTNET_ThreadPool_ThreadTimeoutMs=-1
WINE=/usr/lib/wine/wine64 WINESERVER=/usr/lib/wine/wineserver64
log() { echo "[wine.sh ${SECONDS}s] $*" >&2; }

# 1. Packages
# xdg-utils and feh: the program a double-clicked photo opens in, through Wine's winebrowser
pkgs=(wine64 wine xvfb xauth libgl1-mesa-dri libglx-mesa0 fonts-wine fonts-liberation fonts-dejavu-core xdg-utils feh)
missing=()
for p in "${pkgs[@]}"; do
  dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q 'ok installed' || missing+=("$p")
done
if [ ${#missing[@]} -gt 0 ]; then
  log "installing ${missing[*]}"
  export DEBIAN_FRONTEND=noninteractive
  apt-get update -qq >/dev/null
  apt-get install -y -qq --no-install-recommends "${missing[@]}" >/dev/null
fi

# 2. Publish (dotnet output goes to stderr so stdout carries only the program's output)
rid=win-x64; [ "$(uname -m)" = aarch64 ] && rid=win-arm64
log "publishing $name ($rid) to $out"
dotnet publish "$proj" -c Release -r "$rid" --self-contained true -p:EnableWindowsTargeting=true \
  -o "$out" -nologo -v quiet -clp:NoSummary >&2
asm=$(dotnet msbuild "$proj" -getProperty:AssemblyName -p:EnableWindowsTargeting=true 2>/dev/null | tr -d '\r' || true)
exe="$out/${asm:-$name}.exe"
if [ ! -f "$exe" ]; then
  mapfile -t exes < <(find "$out" -maxdepth 1 -name '*.exe' ! -name createdump.exe)
  [ ${#exes[@]} -eq 1 ] || { log "cannot tell which .exe to run in $out: ${exes[*]:-none}"; exit 1; }
  exe=${exes[0]}
fi

# 3. X server, only when none is given
xvfb_pid=
cleanup() {
  if [ -n "$xvfb_pid" ]; then "$WINESERVER" -k 2>/dev/null || true; kill "$xvfb_pid" 2>/dev/null || true; fi
}
trap cleanup EXIT
if [ -z "${DISPLAY:-}" ]; then
  dfile=$(mktemp)
  Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp 3>"$dfile" 2>/dev/null &
  xvfb_pid=$!
  for _ in $(seq 100); do [ -s "$dfile" ] && break; sleep 0.1; done
  export DISPLAY=":$(tr -dc 0-9 <"$dfile")"; rm -f "$dfile"
  [ "$DISPLAY" != ":" ] || { log "Xvfb did not start"; exit 1; }
  log "started Xvfb on $DISPLAY"
fi

# xdg-open has no viewer of its own for Canon RAW (.cr2); feh shows it, as it does .jpg and .arw (TIFF)
[ -n "$(xdg-mime query default image/x-canon-cr2)" ] || xdg-mime default feh.desktop image/x-canon-cr2

# 4. Wine prefix with fonts registered (WPF crashes in text layout without them) and photos
#    opened by the system's viewer, as Windows does, once
marker="$WINEPREFIX/.wine-sh-setup-3"
if [ ! -f "$marker" ]; then
  log "preparing Wine prefix $WINEPREFIX"
  # no Mono/Gecko install prompts; only here: with mscoree off, .NET IL-only dlls fail to load later
  WINEDLLOVERRIDES="mscoree,mshtml=" "$WINE" wineboot -u >/dev/null 2>&1
  "$WINESERVER" -w
  fontdir="$WINEPREFIX/drive_c/windows/Fonts"; mkdir -p "$fontdir"
  cp /usr/share/wine/fonts/*.ttf /usr/share/fonts/truetype/liberation/*.ttf \
     /usr/share/fonts/truetype/dejavu/DejaVuSans*.ttf "$fontdir/"
  { printf 'Windows Registry Editor Version 5.00\r\n\r\n'
    printf '[HKEY_LOCAL_MACHINE\\Software\\Microsoft\\Windows NT\\CurrentVersion\\Fonts]\r\n'
    for f in "$fontdir"/*.ttf; do f=$(basename "$f"); printf '"%s (TrueType)"="%s"\r\n' "${f%.ttf}" "$f"; done
    printf '\r\n[HKEY_CLASSES_ROOT\\imagen.foto\\shell\\open\\command]\r\n@="\\"C:\\\\windows\\\\system32\\\\winebrowser.exe\\" \\"%%1\\""\r\n'
    for e in jpg jpeg png bmp gif tif tiff cr2 raw arw; do printf '\r\n[HKEY_CLASSES_ROOT\\.%s]\r\n@="imagen.foto"\r\n' "$e"; done
  } | iconv -f UTF-8 -t UTF-16 >"$WINEPREFIX/drive_c/fonts.reg"
  "$WINE" regedit /S 'C:\fonts.reg' >/dev/null 2>&1
  "$WINESERVER" -w
  touch "$marker"
fi

# 5. Run, returning the program's exit code
log "running $(basename "$exe") $*"
rc=0; "$WINE" "$exe" "$@" || rc=$?
exit $rc
