#!/bin/bash
# The Attachments Manager's one script (see README.md):
#   ./run.sh test                  builds everything and runs the tests under Xvfb
#   ./run.sh start ARGUMENT        builds, starts the control center stand-in unless a
#                                  qsscontrolcenter runs already, and starts the program
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
PROGRAM_OUT=$ROOT/src/bin/Debug/net48
CENTER_OUT=$ROOT/stubs/QssControlCenter/bin/Debug/net48
TESTS_OUT=$ROOT/tests/bin/Debug/net48

# Builds a project and puts the shell32 stand-in beside its output.
build() {
    dotnet build "$ROOT/$1" -nologo -v q -clp:ErrorsOnly
    gcc -shared -fPIC -O2 -Wall -o "$2/libshell32.so" "$ROOT/stubs/shell32/shell32.c"
}

# Mono's Encoding.Default follows the locale's code set; the program needs windows-1252, as on
# its users' machines, for a file's bytes to come back unchanged. MONO_IOMAP takes the program's
# backslashed paths; APPDATA holds its log and settings.
setup_environment() {
    if ! locale -a 2>/dev/null | grep -qx en_US.windows1252; then
        zcat /usr/share/i18n/charmaps/CP1252.gz | sed 's/^<code_set_name> CP1252/<code_set_name> windows-1252/' > /tmp/windows-1252.charmap
        localedef -i en_US -f /tmp/windows-1252.charmap en_US.windows1252 || locale -a | grep -qx en_US.windows1252
    fi
    export LANG=en_US.windows1252 LC_ALL=en_US.windows1252 MONO_IOMAP=all
    export APPDATA=${APPDATA:-$HOME/.config/teltanor-appdata}
    mkdir -p "$APPDATA"
}

# Print this Form prints on the default printer; here that is a CUPS queue that writes PDF files
# (Debian's cups-pdf) into ~/PDF.
setup_printer() {
    command -v cupsd > /dev/null || return 0
    pgrep -x cupsd > /dev/null || cupsd
    if ! lpstat -p PDF > /dev/null 2>&1; then
        lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2> /dev/null
        lpadmin -d PDF
    fi
}

# The program exits when no process is named qsscontrolcenter: the stand-in runs in a copy of
# mono of that name.
start_control_center() {
    if pgrep -f '(^|/)qsscontrolcenter( |$)' > /dev/null; then return; fi
    mkdir -p "$CENTER_OUT/host"
    cp "$(readlink -f "$(command -v mono)")" "$CENTER_OUT/host/qsscontrolcenter"
    nohup "$CENTER_OUT/host/qsscontrolcenter" "$CENTER_OUT/QssControlCenter.exe" \
        --usersec "$ROOT/stubs/QssControlCenter/usersec.txt" --districts "$ROOT/stubs/QssControlCenter/districts.txt" \
        > "$APPDATA/qsscontrolcenter.log" 2>&1 < /dev/null &
    for _ in $(seq 60); do
        if (exec 3<> /dev/tcp/127.0.0.1/8733) 2> /dev/null; then return; fi
        sleep 0.5
    done
    echo "The control center stand-in did not start: see $APPDATA/qsscontrolcenter.log" >&2
    exit 1
}

case "${1:-}" in
    test)
        build tests/AttachmentsManager.Tests.vbproj "$TESTS_OUT"
        setup_environment
        setup_printer
        status=0
        rm -f "$TESTS_OUT/results.xml"
        mono --debug "$(find ~/.nuget/packages/xunit.runner.console -name xunit.console.exe -path '*net48*' | head -1)" \
            "$TESTS_OUT/AttachmentsManager.Tests.dll" -noshadow -parallel none -xml "$TESTS_OUT/results.xml" || status=$?
        summary=$(grep -o "<assembly [^>]*>" "$TESTS_OUT/results.xml") || { echo "0 passed, 1 failed"; exit 1; }
        attribute() { echo "$summary" | sed -n "s/.* $1=\"\([0-9]*\)\".*/\1/p"; }
        echo "$(attribute passed) passed, $(( $(attribute failed) + $(attribute errors) )) failed, $(attribute skipped) skipped"
        exit $status
        ;;
    start)
        build stubs/QssControlCenter/QssControlCenter.vbproj "$PROGRAM_OUT"
        setup_environment
        setup_printer
        start_control_center
        cd "$PROGRAM_OUT"
        exec mono LorroZoWCFServicesServices.exe "${@:2}"
        ;;
    *)
        sed -n '2,5p' "$0"
        exit 2
        ;;
esac
