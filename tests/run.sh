#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs every test under Mono in Xvfb
# with a throwaway HOME (My.Settings keeps user.config there). Arguments filter tests by name.
# Where it may, it runs in a network namespace of its own, so that port 8089 and the stand-ins'
# ports belong to this run alone.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/WelroVik.Tests/WelroVik.Tests.vbproj -nologo -v:q -clp:ErrorsOnly
export HOME="$(mktemp -d)" MONO_IOMAP=all
cd tests/WelroVik.Tests/bin/Debug
run='xvfb-run -a -s "-screen 0 1280x1024x24" mono WelroVik.Tests.exe "$@"'
if command -v ip >/dev/null && unshare -n -m ip link set lo up 2>/dev/null; then
  # A veth pair gives the PC code a network card, as a PC has, with a link-local address and no
  # way out; /sys is mounted anew so that Mono sees this namespace's cards. WELROVIK_TEST_NETNS
  # lets the network test take that card down and up.
  exec unshare -n -m bash -c 'mount -t sysfs sysfs /sys && ip link set lo up && { ip link add eth0 type veth peer name eth1 || true; } && ip addr add 169.254.0.1/16 dev eth0 && ip link set eth0 up && ip link set eth1 up && export WELROVIK_TEST_NETNS=1 && '"$run" run "$@"
fi
eval "exec $run"
