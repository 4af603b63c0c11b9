#!/usr/bin/env bash
# DorraLin on this machine (Mono, Xvfb).
#   bash run.sh start   builds, starts the stand-in download server and the program
#   bash run.sh test    builds and runs the tests
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all TEMP="${TEMP:-/tmp}" PATH="$PATH:$HOME/.dotnet/tools"
build() { for p in "$@"; do dotnet build "$p" -nologo -v q -clp:ErrorsOnly\;NoSummary; done; }
out=bin/Debug/net48
# The stand-in download server's certificate for support.example and downloads.example, trusted
# only by what runs with this XDG_CONFIG_HOME (Mono's user certificate store is under it).
tls=$PWD/stubs/DownloadServer/bin/tls
export XDG_CONFIG_HOME=$tls STANDIN_CERTIFICATE=$tls/standin.pfx
if [ ! -f "$STANDIN_CERTIFICATE" ]; then
  mkdir -p "$tls"
  openssl req -x509 -newkey rsa:2048 -nodes -keyout "$tls/standin.key" -out "$tls/standin.pem" -days 3650 -subj /CN=support.example -addext subjectAltName=DNS:support.example,DNS:downloads.example 2>/dev/null
  openssl pkcs12 -export -in "$tls/standin.pem" -inkey "$tls/standin.key" -out "$STANDIN_CERTIFICATE" -passout pass: -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
  cert-sync --user "$tls/standin.pem" >/dev/null
fi
case "${1:-start}" in
start)
  build src stubs/RemoteDesktop stubs/DownloadServer
  # Mono maps no drive letters: while the registry names no AnyDesk folder, the code's default
  # c:\Zaldatia\AnyDesk can't be made here, so name one in this user's home.
  key=/etc/mono/registry/LocalMachine/software/wow6432node/microsoft/windows/currentversion/uninstall/anydesk
  [ -f $key/values.xml ] || { mkdir -p $key; printf '<values>\n<value name="InstallLocation"\ntype="string">%s</value>\n</values>\n' "$HOME/AnyDesk" > $key/values.xml; }
  port=18080
  mono stubs/DownloadServer/$out/DownloadServer.exe "$port" stubs/RemoteDesktop/$out/RemoteDesktop.exe "$STANDIN_CERTIFICATE" &
  server=$!
  trap 'kill $server 2>/dev/null || true' EXIT
  export http_proxy="http://127.0.0.1:$port"
  if [ -z "${DISPLAY:-}" ]; then x="xvfb-run -a -s '-screen 0 1024x768x24'"; else x=; fi
  eval $x mono src/$out/DorraLin.exe '"${@:2}"'
  ;;
test)
  build tests/DorraLin.Tests
  runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
  rm -f "$TEMP/DorraLin.Tests.xml"
  xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" tests/DorraLin.Tests/$out/DorraLin.Tests.dll -noshadow -xml "$TEMP/DorraLin.Tests.xml" || failed=$?
  a=$(grep -o '<assembly [^>]*>' "$TEMP/DorraLin.Tests.xml")
  n() { echo "$a" | sed -E "s/.* $1=\"([0-9]+)\".*/\1/"; }
  echo "$(n passed) passed, $(n failed) failed, $(n skipped) skipped"
  exit "${failed:-0}"
  ;;
esac
