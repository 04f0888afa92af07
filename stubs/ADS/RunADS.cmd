#!/usr/bin/env bash
# A stand-in for the ADS circuit simulator as the post-processors start it: RunADS.cmd in the ADS project folder
# (the folder named in the text box, or the .cmd named there). Copy RunADS.cmd and CloseADS.cmd into that folder.
# It plays the simulator's part of the file handshake with a fixed, plain design:
#  - data/Waves.citi (Post_Run_ADS, Post_Run_ADS_Deembed): reads the A11 and B11 waves and writes data/currents.txt
#    (the port-1 current (a - b)/50 ohm of the first wave set, a line "f re im" per frequency), data/Model_variables.txt
#    (for each wave set, the power into port 1 summed over frequency, 10(|a|^2 - |b|^2) mW), then data/dummy.txt.
#    The simulator runs on after this script returns and the caller clears old outputs first, so this part runs in
#    the background, two seconds later.
#  - data/FileExchange/MUF2ADS<n>.<ext> (Post_Run_ADS_Improved, Post_Run_ICCAP): a pass-through design; each input comes
#    back as ADS2MUF<n>.<ext>, then data/FileExchange/dummy.txt is written.
dir="$(cd "$(dirname "$0")" && pwd)"
data="$dir/data"
if [ -f "$data/Waves.citi" ]; then
  setsid bash -c '
    sleep 2
    awk -v cur="$1/currents.txt" -v var="$1/Model_variables.txt" "
      { sub(/\r\$/, \"\") }
      /^VAR NWaves/ { nw = \$4 }
      /^VAR FREQ/ { nf = \$4 }
      /^VAR_LIST_BEGIN/ { vl++; inlist = 1; k = 0; next }
      /^VAR_LIST_END/ { inlist = 0; next }
      inlist { if (vl == 2) f[k++] = \$1; next }
      /^BEGIN/ { blk++; inb = 1; k = 0; next }
      /^END/ { inb = 0; next }
      inb { split(\$0, p, \",\"); re[blk, k] = p[1] + 0; im[blk, k] = p[2] + 0; k++ }
      END {
        for (i = 0; i < nf; i++) printf \"%s %.15g %.15g\n\", f[i], (re[1, i] - re[2, i]) / 50, (im[1, i] - im[2, i]) / 50 > cur
        for (w = 0; w < nw; w++) {
          s = 0
          for (i = 0; i < nf; i++) { k = w * nf + i; s += 10 * (re[1, k]^2 + im[1, k]^2 - re[2, k]^2 - im[2, k]^2) }
          printf \"%.15g\n\", s > var
        }
      }" "$1/Waves.citi"
    touch "$1/dummy.txt"
  ' _ "$data" </dev/null >/dev/null 2>&1 &
fi
ex="$data/FileExchange"
if [ -d "$ex" ] && ls "$ex" | grep -qi '^muf2ads'; then
  for f in "$ex"/*; do
    name="$(basename "$f")"
    case "${name,,}" in
      muf2ads*) cp "$f" "$ex/ADS2MUF${name:7}" ;;
    esac
  done
  touch "$ex/dummy.txt"
fi
exit 0
