#!/bin/sh
# Stand-in for the Windows Perl executables that the program looks for (JPERL.EXE and PERL.EXE of
# the folder that MPERL names, and Jperl.exe in Perl\bin beside the program's folder): hands on to
# this system's perl, with the backslashes in the arguments turned into slashes, as Perl on
# Windows takes such paths.
for arg do
    shift
    set -- "$@" "$(printf '%s' "$arg" | tr '\\' '/')"
done
exec perl "$@"
