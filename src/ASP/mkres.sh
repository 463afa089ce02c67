#!/bin/bash
# Writes the Win32 .res file that carries the page's string resource: an empty entry, then the
# text of $1 as resource type 0xEBB, name 101, language 0, padded to 4 bytes. Output goes to $2.
set -e
size=$(wc -c < "$1")
word() { printf "$(printf '\\%03o\\%03o\\%03o\\%03o' $(($1 & 255)) $(($1 >> 8 & 255)) $(($1 >> 16 & 255)) $(($1 >> 24 & 255)))"; }
{
  for w in 0 32 0xFFFF 0xFFFF 0 0 0 0; do word $w; done
  for w in $size 32 0x0EBBFFFF 0x0065FFFF 0 0x30 0 0; do word $w; done
  cat "$1"
  head -c $(( (4 - size % 4) % 4 )) /dev/zero
} > "$2"
