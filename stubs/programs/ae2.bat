#!/bin/sh
# Stand-in for ae2.bat, DeepLook's auto-enhance: ae2.bat <mask> <file.tif> <FILE> <backlight>
# Writes FILE.jpg (levels stretched) and FILE.png (transparent where the backlit mask is bright)
# beside the tif, using the base name of the upper-cased third argument.
m=$(printf '%s' "$1" | tr '\\' /); tif=$(printf '%s' "$2" | tr '\\' /)
o=$(dirname "$tif")/$(basename "$(printf '%s' "$3" | tr '\\' /)")
gm convert "$tif" -normalize "$o.jpg" || exit 1
[ -f "$m" ] || exit 0
t=$(mktemp -d) || exit 1
trap 'rm -rf "$t"' EXIT
gm convert "$m" -resize "$(gm identify -format %wx%h "$tif")!" -colorspace gray -negate "$t/a.png" &&
gm composite -compose CopyOpacity "$t/a.png" "$tif" "$o.png"
