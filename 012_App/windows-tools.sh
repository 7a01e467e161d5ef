#!/usr/bin/env bash
# Host bridge for 起動時刻管理02.exe (012), not part of the program. Its start registers the Windows
# programs explorer, taskmgr and Windows Media Player as default items and ends where one of them is
# missing. It looks for them at C:\Windows\explorer.exe, C:\Windows\system32\taskmgr.exe and
# C:\Program Files\Windows Media Player\wmplayer.exe; Mono (MONO_IOMAP=all) reads such a path as a
# file of that whole name in the current folder, which is the main folder when the program runs
# (run.sh). This lays the built suite's 実行のみ.exe stand-in (stubs/RunOnly: opens what it is given)
# under each of those names there, and again at the path with "/" for "\" (C:/Windows/explorer.exe), where
# Mono reads such a file's bytes (009 hashes the main program's exes). Run it after the build.
set -euo pipefail
main=$(cd "$(dirname "$0")/.." && pwd)/build/起動時刻管理
for target in 'C:\Windows\explorer.exe' 'C:\Windows\system32\taskmgr.exe' 'C:\Program Files\Windows Media Player\wmplayer.exe'; do
  cp "$main/EXE色々/実行のみ.exe" "$main/$target"
  mkdir -p "$main/$(dirname "${target//\\//}")" && cp "$main/$target" "$main/${target//\\//}"
done
