#!/bin/sh
# Stand-in for the programs that open a file for the user, which this system lacks: Notepad.exe of
# the Windows folder (and notepad.exe on the PATH), the document editor Moriedit.exe and the
# browser's iexplore.exe. Hands the file on to xedit, with backslashes turned into slashes.
for arg do
    shift
    set -- "$@" "$(printf '%s' "$arg" | tr '\\' '/')"
done
exec xedit "$@"
