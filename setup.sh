#!/bin/bash
# The installer's part, for this checkout: the integration's registry keys and values, with the
# checker products pointing at the stand-in product folder in stubs/. Mono keeps HKLM under
# /etc/mono/registry, one values.xml in a lower-case folder per key.
set -e
root="$(cd "$(dirname "$0")" && pwd)/"
product="${root}stubs/QAProduct/"
registry=/etc/mono/registry/LocalMachine/software
key() { # key folder, then name type value for each value
  local folder="$registry/$1"; shift
  mkdir -p "$folder"
  { echo "<values>"
    while [ $# -gt 0 ]; do echo "<value name=\"$1\" type=\"$2\">$3</value>"; shift 3; done
    echo "</values>"; } > "$folder/values.xml"
}
integration="pr:qa/vs .net 2003 integration"
key "$integration" FirstTime int 1 QANetPath string "$root"
key "$integration/qac" VERSION string 7.2 QACPATH string "$product" QACBIN string "${product}bin/" QACOUTPATH string "${root}qaout/"
key "$integration/qacpp" VERSION string 2.2 QACPPPATH string "$product" QACPPBIN string "${product}bin/" QACPPOUTPATH string "${root}qaout/"
key "microsoft/visualstudio/7.1/addins/qanetaddin.connect"
mkdir -p "${root}qaout" "${root}bin"
# Utills reads the dialog's settings as bin\QANETConfig.exe.config: the same file on Windows.
ln -sfn QANetConfig.exe.config "${root}bin/QANETConfig.exe.config"
