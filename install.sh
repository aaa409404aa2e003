#!/usr/bin/env bash
# Installs from Debian's packages what the program and its tests need and the machine lacks:
# Mono with its facades, Mono's Windows Forms, and Xvfb with xauth for the tests.
need=()
for p in mono-devel libmono-system-windows-forms4.0-cil xvfb xauth; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
[ ${#need[@]} -eq 0 ] && exit 0
sudo=; [ "$(id -u)" = 0 ] || sudo=sudo
$sudo apt-get update && DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y "${need[@]}"
