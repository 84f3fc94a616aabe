#!/bin/sh
# Stand-in for lmutil1.bat, the batch file beside the plug-in that runs the FLEXlm utility lmutil with its arguments.
exec "$(dirname "$0")/lmutil" "$@"
