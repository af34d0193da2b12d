#!/bin/sh
# Stand-in for the PDF reader (host stand-in, not a real reader): the program starts the
# reader registered under ClassesRoot "Software\Adobe\Acrobat\Exe" with a manual's path.
# This script only records what it was asked to open, one line per call, in the log file
# ${PDFREADER_LOG:-/tmp/pdfreader.log}.
printf '%s %s\n' "$(date '+%Y-%m-%d %H:%M:%S')" "$*" >> "${PDFREADER_LOG:-/tmp/pdfreader.log}"
