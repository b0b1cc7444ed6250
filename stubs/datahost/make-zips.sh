#!/bin/sh
# Builds the data host's zip files under site/ from the plain folders under zips/
# (zips/<path>/<name>/ becomes site/<path>/<name>.zip). Needs the zip tool.
set -e
cd "$(dirname "$0")"
here=$(pwd)
for dir in zips/ActiveStatus zips/ArchiveTracks/* zips/EvacData/*/* zips/Maps/*/*; do
  out="site/${dir#zips/}.zip"
  mkdir -p "$(dirname "$out")"; rm -f "$out"
  (cd "$dir" && zip -q -X -D -r "$here/$out" .)
done
# The wind-probability zip holds the three CSV files, plus the same files zipped once more under
# the name of their issue time (tpcprblty.YYYYMMDDHH.zip), at the top and in a "latest" folder.
t=$(mktemp -d)
cp zips/WindProbs/LatestWindProbs/*.csv "$t"
mkdir -p site/WindProbs "$t/latest"; rm -f site/WindProbs/LatestWindProbs.zip
(cd "$t" && zip -q -X tpcprblty.2026121303.zip Latest_*.csv && cp tpcprblty.2026121303.zip latest/ \
  && zip -q -X -r "$here/site/WindProbs/LatestWindProbs.zip" .)
rm -rf "$t"
