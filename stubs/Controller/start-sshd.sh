#!/usr/bin/env bash
# Stand-in for the SSH/SFTP side of an mPro controller: starts Debian's sshd on <address> port 22 with a throwaway
# host key (made in a new temp folder) and two test accounts (password "mpro"):
#   mpro      SSH shell = ctlsh, the controller stand-in's shell on <diskFolder>
#   mprosftp  SFTP only, chrooted to <diskFolder>, so /h0/... is <diskFolder>/h0/...
# Usage (as root): start-sshd.sh <127.0.0.x> <diskFolder>   prints the pid of sshd; stop it with kill <pid>.
# sshd's chroot rule: <diskFolder> and each folder above it must be root-owned and not writable by group/others.
set -eu
addr=$1
disk=$(realpath "$2")
here=$(cd "$(dirname "$0")" && pwd)
chmod 755 "$here/ctlsh"
getent group mpro >/dev/null || groupadd mpro
id mpro >/dev/null 2>&1 || useradd -M -d /tmp -g mpro -s "$here/ctlsh" mpro
id mprosftp >/dev/null 2>&1 || useradd -M -d / -g mpro -s /usr/sbin/nologin mprosftp
usermod -s "$here/ctlsh" mpro >/dev/null 2>&1 || true
printf 'mpro:mpro\nmprosftp:mpro\n' | chpasswd
chown root:root "$disk"
chmod 755 "$disk"
find "$disk" -mindepth 1 -exec chgrp mpro {} + -exec chmod g+w {} +
for d in /tmp/mpro-sshd.*; do [ -s "$d/sshd.pid" ] && ! kill -0 "$(cat "$d/sshd.pid")" 2>/dev/null && rm -rf "$d"; done  # ended runs
tmp=$(mktemp -d /tmp/mpro-sshd.XXXXXX)
ssh-keygen -q -t ed25519 -N '' -f "$tmp/host_key"
mkdir -p /run/sshd
cat > "$tmp/sshd_config" <<CONF
ListenAddress $addr:22
HostKey $tmp/host_key
PidFile $tmp/sshd.pid
UsePAM no
PasswordAuthentication yes
KbdInteractiveAuthentication no
PermitRootLogin no
AllowUsers mpro mprosftp
PrintMotd no
PrintLastLog no
SetEnv CONTROLLER_DISK="$disk"
Subsystem sftp internal-sftp -u 002
Match User mprosftp
  ChrootDirectory "$disk"
  ForceCommand internal-sftp -u 002
CONF
/usr/sbin/sshd -f "$tmp/sshd_config" -E "$tmp/sshd.log"
for _ in $(seq 50); do [ -s "$tmp/sshd.pid" ] && break; sleep 0.1; done
[ -s "$tmp/sshd.pid" ] || { cat "$tmp/sshd.log" >&2; rm -rf "$tmp"; exit 1; }
cat "$tmp/sshd.pid"
