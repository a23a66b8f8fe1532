#!/bin/sh
# Run in the program's working folder: links each external program the program names
# (AppConfig.StoreFolderPath1-3, whose names are hidden strings: under the StringTable stand-in
# they are the relative paths <id>/<id> below) to the program that plays its role.
#   1 stream dump tool (-url ADDRESS)         -> stubs/stream-dump (a small replacement on ffmpeg)
#   2 RTMP dump tool (rtmpdump's options)     -> rtmpdump
#   3 converter and dumper                    -> ffmpeg
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p -- -352578997
ln -sf "$here/stream-dump" -- -352578997/-352569771
ln -sf "$(command -v rtmpdump)" -- -352578997/-352569777
ln -sf "$(command -v ffmpeg)" -- -352578997/-352569792
