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
# The forms' font MS UI Gothic is missing: IPAGothic (fonts-ipafont-gothic), whose line is as tall, stands for it;
# in the fallback font Mono leaves blank a label whose line is taller than the label (README).
if [ ! -e "$HOME/.config/fontconfig/fonts.conf" ] && [ -n "$(fc-list IPAGothic)" ]; then
  mkdir -p "$HOME/.config/fontconfig"
  printf '<?xml version="1.0"?>\n<fontconfig>\n <alias binding="same"><family>MS UI Gothic</family><prefer><family>IPAGothic</family></prefer></alias>\n</fontconfig>\n' > "$HOME/.config/fontconfig/fonts.conf"
fi
# libgdiplus takes a "\" path literally: 011's dial picture is saved and read through this link (README).
mkdir -p "$HOME/.config/Galrero/DragDrop"
[ -L "$HOME/.config\\Galrero\\DragDrop\\Timer画像.png" ] || ln -s ".config/Galrero/DragDrop/Timer画像.png" "$HOME/.config\\Galrero\\DragDrop\\Timer画像.png"
export MONO_IOMAP=all
# explorer.exe, which 008 and 012 run to show a folder, is a shim that hands it to xdg-open (README).
export PATH="$here/stubs/HostBin:$PATH"
# A program started by a "\" path (012 and 007 start the helpers so) finds its DLLs through MONO_PATH.
export MONO_PATH="$here/build/起動時刻管理/EXE色々:$here/build/起動時刻管理"
cd "$(dirname "$exe")"
exec mono "$exe" "$@"
