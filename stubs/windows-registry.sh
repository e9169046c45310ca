#!/usr/bin/env bash
# Stands in for: the Windows version values that Windows itself keeps in
# HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion (read by FormUtil.bSrt_WinVer).
# Mono stands in for Windows; this writes those values into Mono's registry store
# (LocalMachine under $MONO_REGISTRY_PATH, else /etc/mono/registry), as a supported
# Windows 11 (version 10.0, build 22631) reports them. The version check itself stays.
# Usage: bash stubs/windows-registry.sh [build]   (build defaults to 22631)
set -eu
build="${1:-22631}"
store="${MONO_REGISTRY_PATH:-/etc/mono/registry}"
key="$store/LocalMachine/software/microsoft/windows nt/currentversion"
mkdir -p "$key"
cat > "$key/values.xml" <<XML
<values>
<value name="CurrentMajorVersionNumber"
type="int">10</value>
<value name="CurrentMinorVersionNumber"
type="int">0</value>
<value name="CurrentBuildNumber"
type="string">$build</value>
</values>
XML
