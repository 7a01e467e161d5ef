#!/usr/bin/env bash
# Starts one program of the built suite by name: ./run.sh NAME [arguments...]
# NAME is an exe's file name without .exe (for example 休止 or 起動時刻管理02).
# HOME is a fresh folder unless SUITE_HOME gives one; DISPLAY is kept where one is given.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
name=$1; shift
exe=$(find "$here/build/起動時刻管理" -name "$name.exe" | head -n 1)
[ -n "$exe" ] || { echo "no $name.exe in build/起動時刻管理: build first (see README.md)" >&2; exit 2; }
export HOME=${SUITE_HOME:-$(mktemp -d)}
mkdir -p "$HOME/.config" "$HOME/Desktop" "$HOME/Pictures" "$HOME/Music" "$HOME/Videos"
# No sound card: give ALSA a null device, or My.Computer.Audio.Play never returns.
if ! grep -q '[0-9]' /proc/asound/cards 2>/dev/null && [ ! -e "$HOME/.asoundrc" ]; then
  printf 'pcm.!default { type null }\nctl.!default { type hw card 0 }\n' > "$HOME/.asoundrc"
fi
export MONO_IOMAP=all
cd "$(dirname "$exe")"
exec mono "$exe" "$@"
