#!/bin/sh
# Stand-in for a web browser and mail program (not a real one): the program hands web and mailto
# addresses to xdg-open, which starts the program named in BROWSER. Point BROWSER at this script
# to see what was handed over: it appends each address, one line per call, to the log file
# ${BROWSER_LOG:-/tmp/browser.log}.
printf '%s %s\n' "$(date '+%Y-%m-%d %H:%M:%S')" "$*" >> "${BROWSER_LOG:-/tmp/browser.log}"
