#!/bin/sh
# Stand-in for bin\unzip.exe: hands its arguments, each \ turned into /, to Debian's unzip.
for argument in "$@"; do
    set -- "$@" "$(printf '%s' "$argument" | tr '\\' '/')"
    shift
done
exec unzip "$@"
