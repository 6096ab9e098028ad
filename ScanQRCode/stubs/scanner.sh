#!/usr/bin/env bash
# Stand-in for the QR scanner: makes a pseudo-terminal, links it at the path it is given, prints that
# path, then sends each line typed on its standard input as one scan: the line's UTF-8 bytes, without
# the line end. ScanQRCode reads it when that path is its port name.
set -euo pipefail
link=${1:?usage: scanner.sh PATH}
( while [ ! -e "$link" ]; do sleep 0.1; done; echo "$link" ) &
while IFS= read -r line; do printf '%s' "$line"; done | socat -u STDIN "PTY,link=$link,rawer"
