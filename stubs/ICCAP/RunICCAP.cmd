#!/usr/bin/env bash
# A stand-in for the IC-CAP model extractor as Post_Run_ICCAP starts it: RunICCAP.cmd in the IC-CAP folder (copy it
# there). It plays the extractor's part of the file handshake: it reads the calibrated measurement files the
# post-processor wrote (*_calibrated.mdm in the subfolders) and writes iccap_out.variables, one line "k n" per file, n
# being the number of data points the k-th file holds, then iccap_done.txt. It writes no model (.mdif) file.
dir="$(cd "$(dirname "$0")" && pwd)"
k=0
: > "$dir/iccap_out.variables.tmp"
while IFS= read -r f; do
  k=$((k + 1))
  n=$(grep -cE '^[[:space:]]*[-+0-9.]' "$f")
  echo "$k $n" >> "$dir/iccap_out.variables.tmp"
done < <(find "$dir" -mindepth 2 -name '*_calibrated.mdm' | sort)
mv "$dir/iccap_out.variables.tmp" "$dir/iccap_out.variables"
touch "$dir/iccap_done.txt"
exit 0
